' An AutoCAD settings dialog, opened by the SSETUP_SXCAD command, edits layer names, drawing
' sizes, layer colors and command shortcuts. On load it fills the text boxes from the
' mdl_setup_sxcad config and colors the pn_ panels from the color file, trying JSON first and then
' key=value lines. It also lists the commands parsed from the @sxCAD.lsp file. The OK and defaults
' buttons both add the font folder to AutoCAD's support path, save the text values and call
' Khoi_Tao_sxcad_MacDinh; the defaults button also resets every panel color and deletes the
' Settings folder. A panel's color key comes from its name with "pn_" swapped for "RGB_". cmdList
' is read by row index, so it must stay in the same order as the list view rows.
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime

Public Class Setup_sxcad_new
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Built by appending the file name directly to Return_App_Path, so that path is expected to
    ''' end with a separator; the "Settings" and "Font_sxcad\fonts" paths below rely on the same
    ''' thing. This path is read when the list view is filled, when a shortcut is renamed, and when
    ''' the file is reloaded into AutoCAD.
    ''' </summary>
    Public pathlispFile As String = molFunc.Return_App_Path() & "@sxCAD.lsp"
    Private SLT As New SuaLenhTat()
    ''' <summary>
    ''' Filled by DocLenhTatLV from the lisp file. bSuaLuu_Click uses a list view row index directly
    ''' as an index into this list, so the two must keep the same order and count.
    ''' </summary>
    Private cmdList As List(Of SuaLenhTatInfo)

    <CommandMethod("SSETUP_SXCAD")>
    Public Sub sxCAD_SETUP_new()
        ' ShowModalDialog blocks the command until the form closes; Using then disposes the form.
        Using frm As New Setup_sxcad_new()
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
        End Using
    End Sub
    ''' <summary>
    ''' The text config is loaded before the colors and the command list. Setting txt_tyle_ChiTiet
    ''' here fires the TextChanged chain, but Open_Data_text_sxcad then writes the stored sizes over
    ''' the chained values.
    ''' </summary>
    Private Sub Setup_sxcad_Load(sender As Object, e As EventArgs) Handles Me.Load
        Open_Data_text_sxcad()
        Open_Data_MAU_sxcad()
        DocLenhTatLV()
    End Sub
    ''' <summary>
    ''' The order matters: the support path is fixed first, then the text defaults are shown and
    ''' saved, then the colors are reset and saved, then the module is initialised. The Settings
    ''' folder is deleted before closing, and a failed delete is only logged, so Close still runs.
    ''' </summary>
    Private Sub btn_mac_dinh_md_Click(sender As Object, e As EventArgs) Handles btn_mac_dinh_md.Click
        GetPathSupport()
        Save_default_Ssetup_text_sxcad()
        Mac_Dinh_Mau_SXCAD()
        mdl_setup_sxcad.Khoi_Tao_sxcad_MacDinh()
        Delete_file_form()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Saves the current box values without touching colors; panel colors are already saved at the
    ''' moment each one is picked in Chon_Mau_sxcad.
    ''' </summary>
    Private Sub btn_DongY_Click(sender As Object, e As EventArgs) Handles btn_DongY.Click
        GetPathSupport()
        Save_Data_text_sxcad()
        mdl_setup_sxcad.Khoi_Tao_sxcad_MacDinh()
        ' Val reads the leading number and gives 0 for non-numeric text. CInt then rounds half to
        ' even, so "30.5" becomes 30 and "31.5" becomes 32.
        mdl_tkt.SYS_Configtk.A_Chieu_dai_noi_chongtk = CInt(Val(txt_Neo_thep.Text))
        Me.Close()
    End Sub

    Private Sub txt_tyle_ChiTiet_TextChanged(sender As Object, e As EventArgs) Handles txt_tyle_ChiTiet.TextChanged
        ' Text height is 2.5 times the detail scale, rounded to one decimal: "25" gives 62.5 and
        ' "20" gives 50. Val only accepts "." as the decimal mark, so "2,5" is read as 2. This
        ' assignment fires txt_caochu_TextChanged in turn.
        txt_caochu.Text = CStr(Math.Round(2.5 * Val(txt_tyle_ChiTiet.Text), 1))
    End Sub

    Private Sub txt_caochu_TextChanged(sender As Object, e As EventArgs) Handles txt_caochu.TextChanged
        ' The dimension spacing is twice the text height, rounded to a whole number with
        ' half-to-even rounding. 62.5 gives 125, while 31.25 gives Round(62.5) = 62.
        txt_kc2dim.Text = CStr(Math.Round(2 * (Val(txt_caochu.Text)), 0))
    End Sub
    ''' <summary>
    ''' Removes the whole Settings folder under the app path, including subfolders. Any failure is
    ''' logged and swallowed, so callers carry on.
    ''' </summary>
    Sub Delete_file_form()
        Dim mainPath As String = molFunc.Return_App_Path()
        ' Đường dẫn thư mục cần xóa (norlazo gồm cả thư mục con)
        Dim folderPath As String = mainPath & "Settings"
        ' Kiểm tra nếu thư mục tồn tại
        If System.IO.Directory.Exists(folderPath) Then
            Try
                ' Xóa thư mục cùng với tất cả file và thư mục con bên trong
                System.IO.Directory.Delete(folderPath, True)
            Catch ex As System.Exception
                mdl_setup_sxcad.Log_Error_SXC("Error deleting legacy folder", ex)
            End Try
        Else
            ' Thư mục không tồn tại — không làm gì
        End If
    End Sub

    Private Sub pn_BT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_BT.MouseClick
        ' Every panel handler below passes its own panel. The panel's Name decides which RGB_ key
        ' the picked color is saved under, so renaming a panel changes where its color is stored.
        Chon_Mau_sxcad(pn_BT)
    End Sub

    'pn_TC
    Private Sub pn_TC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TC.MouseClick
        Chon_Mau_sxcad(pn_TC)
    End Sub
    'pn_TD
    Private Sub pn_TD_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TD.MouseClick
        Chon_Mau_sxcad(pn_TD)
    End Sub
    'pn_TEXT
    Private Sub pn_TEXT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TEXT.MouseClick
        Chon_Mau_sxcad(pn_TEXT)
    End Sub
    'pn_MC
    Private Sub pn_MC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_MC.MouseClick
        Chon_Mau_sxcad(pn_MC)
    End Sub
    'pn_KHAC
    Private Sub pn_KHAC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_KHAC.MouseClick
        Chon_Mau_sxcad(pn_KHAC)
    End Sub
    'pn_TEXT MC
    Private Sub pn_TEXT_MC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TEXT_MC.MouseClick
        Chon_Mau_sxcad(pn_TEXT_MC)
    End Sub
    'pn_TRUC
    Private Sub pn_TRUC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TRUC.MouseClick
        Chon_Mau_sxcad(pn_TRUC)
    End Sub
    'pn_DIM
    Private Sub pn_DIM_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_DIM.MouseClick
        Chon_Mau_sxcad(pn_DIM)
    End Sub
    'pn_DUT
    Private Sub pn_DUT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_DUT.MouseClick
        Chon_Mau_sxcad(pn_DUT)
    End Sub
    'pn_TUONG
    Private Sub pn_TUONG_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TUONG.MouseClick
        Chon_Mau_sxcad(pn_TUONG)
    End Sub
    'pn_CUADI
    Private Sub pn_CUADI_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_CUADI.MouseClick
        Chon_Mau_sxcad(pn_CUADI)
    End Sub
    'pn_CUASO
    Private Sub pn_CUASO_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_CUASO.MouseClick
        Chon_Mau_sxcad(pn_CUASO)
    End Sub
    'pn_COT
    Private Sub pn_COT_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_COT.MouseClick
        Chon_Mau_sxcad(pn_COT)
    End Sub
    'pn_SAN
    Private Sub pn_SAN_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_SAN.MouseClick
        Chon_Mau_sxcad(pn_SAN)
    End Sub
    'pn_TRAN
    Private Sub pn_TRAN_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TRAN.MouseClick
        Chon_Mau_sxcad(pn_TRAN)
    End Sub
    'pn_OP
    Private Sub pn_OP_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_OP.MouseClick
        Chon_Mau_sxcad(pn_OP)
    End Sub
    'pn_LOTHUNG
    Private Sub pn_LOTHUNG_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_LOTHUNG.MouseClick
        Chon_Mau_sxcad(pn_LOTHUNG)
    End Sub
    'pn_TRATNGOAI
    Private Sub pn_TRATNGOAI_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_TRATNGOAI.MouseClick
        Chon_Mau_sxcad(pn_TRATNGOAI)
    End Sub
    'pn_KT_KHAC
    Private Sub pn_KT_KHAC_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_KT_KHAC.MouseClick
        Chon_Mau_sxcad(pn_KT_KHAC)
    End Sub
    'pn_DAM
    Private Sub pn_DAM_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_DAM.MouseClick
        Chon_Mau_sxcad(pn_DAM)
    End Sub
    'pn_MELRONIA
    Private Sub pn_MELRONIA_MouseClick(sender As Object, e As MouseEventArgs) Handles pn_MELRONIA.MouseClick
        Chon_Mau_sxcad(pn_MELRONIA)
    End Sub

    ''' <summary>
    ''' Turns "R,G,B" into a Color, with white as the fallback. Empty or null input gives white, and
    ''' so do fewer than three parts. Parts after the third are ignored. Non-numeric parts, or
    ''' values outside 0 to 255 (which make FromArgb throw), are caught and also give white. For
    ''' example, "255,127,0" gives (255,127,0).
    ''' </summary>
    Private Function ParseColorString(rgbString As String) As Color
        If String.IsNullOrEmpty(rgbString) Then Return Color.White
        Try
            Dim parts As String() = rgbString.Split(","c)
            If parts.Length >= 3 Then
                Return Color.FromArgb(Convert.ToInt32(parts(0)), Convert.ToInt32(parts(1)), Convert.ToInt32(parts(2)))
            End If
        Catch
        End Try
        Return Color.White
    End Function

    Public Sub Open_Data_MAU_sxcad()
        Try
            ' ===== JSON =====
            If System.IO.File.Exists(mdl_setup_sxcad.FILE_PATH_COLOR) Then
                Dim jsonContent As String = System.IO.File.ReadAllText(mdl_setup_sxcad.FILE_PATH_COLOR)
                ' Only content that starts with "{" after trimming is treated as JSON. A
                ' JsonException, or a null result, falls through to the line-based reader below.
                If jsonContent.Trim().StartsWith("{") Then
                    Try
                        Dim colors = Newtonsoft.Json.JsonConvert.DeserializeObject(Of mdl_setup_sxcad.SxcadColorRGBConfig)(jsonContent)
                        If colors IsNot Nothing Then
                            ' Every public property whose name starts with "RGB_" is matched by
                            ' reflection to the panel with the same suffix; for example, RGB_TD
                            ' colors pn_TD. Properties with no matching Panel are skipped.
                            For Each prop In colors.GetType().GetProperties()
                                If prop.Name.StartsWith("RGB_") Then
                                    Dim rgbVal As String = System.Convert.ToString(prop.GetValue(colors))
                                    Dim panelName As String = prop.Name.Replace("RGB_", "pn_")
                                    ' Searching with True also finds panels nested inside other
                                    ' containers. Only the first match is used, and only if it is
                                    ' a Panel.
                                    Dim foundControls() As Control = Me.Controls.Find(panelName, True)
                                    If foundControls.Length > 0 AndAlso TypeOf foundControls(0) Is Panel Then
                                        foundControls(0).BackColor = ParseColorString(rgbVal)
                                    End If
                                End If
                            Next
                            ' Returning here means a parsed JSON file is never also read line by
                            ' line.
                            Return
                        End If
                    Catch ex As Newtonsoft.Json.JsonException
                    End Try
                End If
            End If
            ' ===== /JSON =====
            Dim lines() As String = mdl_setup_sxcad.ReadAllLinesSafe(mdl_setup_sxcad.FILE_PATH_COLOR)
            For Each line In lines
                Dim parts() As String = line.Split("="c)
                If parts.Length < 2 Then Continue For
                Dim key As String = parts(0).Trim()
                Dim val As String = parts(1).Trim()
                Dim colorRGB As Color = ParseColorString(val)
                Dim panelName As String = key.Replace("RGB_", "pn_")
                Dim foundControls() As Control = Me.Controls.Find(panelName, True)
                If foundControls.Length > 0 AndAlso TypeOf foundControls(0) Is Panel Then
                    foundControls(0).BackColor = colorRGB
                End If
            Next
        Catch ex As System.Exception
            mdl_setup_sxcad.Log_Error_SXC("Error in Open_Data_MAU_sxcad", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Resets each of the 22 color slots in three steps: it colors the panel on screen, saves the
    ''' "R,G,B" string under RGB_ plus the key, and saves the ACI index that RGBtoIndex gives for
    ''' that string. For example, "TD" is saved as RGB_TD = "255,127,0".
    ''' </summary>
    Sub Mac_Dinh_Mau_SXCAD()
        Dim defaultColors As New Dictionary(Of String, Color) From {
            {"BT", Color.White},
            {"TC", Color.Lime},
            {"TD", Color.FromArgb(255, 127, 0)},
            {"TEXT", Color.FromArgb(191, 255, 0)},
            {"MC", Color.Magenta},
            {"KHAC", Color.FromArgb(132, 132, 132)},
            {"TEXT_MC", Color.FromArgb(0, 255, 191)},
            {"TRUC", Color.FromArgb(91, 91, 91)},
            {"DIM", Color.FromArgb(132, 132, 132)},
            {"DUT", Color.FromArgb(91, 91, 91)},
            {"TUONG", Color.White},
            {"CUADI", Color.Green},
            {"CUASO", Color.Blue},
            {"COT", Color.Magenta},
            {"SAN", Color.Cyan},
            {"TRAN", Color.FromArgb(19, 88, 28)},
            {"OP", Color.FromArgb(165, 145, 82)},
            {"LOTHUNG", Color.FromArgb(255, 63, 0)},
            {"TRATNGOAI", Color.FromArgb(127, 0, 255)},
            {"KT_KHAC", Color.FromArgb(91, 91, 91)},
            {"DAM", Color.Yellow},
            {"MELRONIA", Color.Red}
        }

        For Each kvp As KeyValuePair(Of String, Color) In defaultColors
            Dim panelName As String = "pn_" & kvp.Key
            Dim keyFile As String = "RGB_" & kvp.Key
            ' Byte fields are joined as decimal text, so Color.Lime becomes "0,255,0", the same
            ' format ParseColorString reads back.
            Dim rgbVal As String = kvp.Value.R & "," & kvp.Value.G & "," & kvp.Value.B

            ' Cập nhật màu hiển thị trên UI
            Dim foundControls() As Control = Me.Controls.Find(panelName, True)
            If foundControls.Length > 0 AndAlso TypeOf foundControls(0) Is Panel Then
                foundControls(0).BackColor = kvp.Value
            End If

            ' Ghi lại giá trị RGB
            mdl_setup_sxcad.Save_Color_To_File_sxcad(keyFile, rgbVal)

            ' Ghi lại chỉ số màu ACI
            mdl_setup_sxcad.Save_Color_To_File_sxcad1(keyFile, CStr(mdl_setup_sxcad.RGBtoIndex(rgbVal)))
        Next
    End Sub

    Sub Chon_Mau_sxcad(panel1 As Panel)
        ' Mở hộp thoại chọn màu
        Dim creColor As New Autodesk.AutoCAD.Windows.ColorDialog()

        ' Cấu hình hộp thoại 
        creColor.IncludeByBlockByLayer = False ' Không cho phép chọn Bylaer và ByBlock 
        ' The dialog opens preset to the ACI color that GetACIfromRGB gives for the panel's
        ' current color. Because ByLayer and ByBlock cannot be picked, ColorValue below is always
        ' a concrete RGB.
        creColor.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, mdl_setup_sxcad.GetACIfromRGB(panel1.BackColor))

        Dim result As DialogResult = creColor.ShowDialog
        ' If the dialog is cancelled, nothing is saved and the panel keeps its color.
        If result = DialogResult.OK Then
            panel1.BackColor = creColor.Color.ColorValue

            ' --- Lấy 3 thành phần R, G, B ---
            Dim r As String = creColor.Color.ColorValue.R
            Dim g As String = creColor.Color.ColorValue.G
            Dim b As String = creColor.Color.ColorValue.B

            ' --- Nối chuỗi lại để lưu dưới dạng: R,G,B
            Dim rgbString As String = r & "," & g & "," & b
            Dim objcolor As Autodesk.AutoCAD.Colors.Color = creColor.Color 'truyền dữ liệu từ hộp thoại vào một biến Color
            Dim aciIndex As Integer = objcolor.ColorIndex 'Lấy chỉ mục của màu ACI
            ' The key comes from the panel name; for example, pn_TEXT_MC becomes RGB_TEXT_MC. This
            ' matches the keys that Open_Data_MAU_sxcad maps back to panels.
            Dim key As String = panel1.Name.Replace("pn_", "RGB_")

            mdl_setup_sxcad.Save_Color_To_File_sxcad(key, rgbString)
            mdl_setup_sxcad.Save_Color_To_File_sxcad1(key, CStr(aciIndex)) ' Lưu chỉ mục ACI
        End If
    End Sub

    ''' <summary>
    ''' The radio choice is stored as "1" when rdb_text_manh is checked and "2" otherwise, which
    ''' matches the DayManh1 test in Open_Data_text_sxcad.
    ''' </summary>
    Sub Save_Data_text_sxcad()
        Dim so_Text_manh As String
        If rdb_text_manh.Checked = True Then
            so_Text_manh = "1"
        Else
            so_Text_manh = "2"
        End If

        Try
            ' The 34 values follow a fixed position order: 10 LA layer names, then 10 size and
            ' symbol fields, then the "1"/"2" flag at index 20, then 12 SXC layer names, then the
            ' foundation cover. The literal array in Save_default_Ssetup_text_sxcad uses the same
            ' order, so any new field must be added at the same position in both.
            Dim values As String() = {TXT_LA_BETONG.Text, TXT_LA_THEPCHINH.Text, TXT_LA_THEPDAI.Text, TXT_LA_TEXT.Text, TXT_LA_NETCAT.Text, TXT_LA_KHAC.Text, TXT_LA_TEXTMC.Text, TXT_LA_TIMTRUC.Text, TXT_LA_DIM.Text, TXT_LA_DUT.Text, txt_tyle_ChiTiet.Text, txt_caochu.Text, txt_kc2dim.Text, txt_chu_shop_thep.Text, txt_cao_luoi_truc.Text, txt_baove_thep.Text, txt_hatch_bt.Text, txt_Neo_thep.Text, txt_thep_chan_Cot.Text, txt_ky_hieu_rai_thep.Text, so_Text_manh, TXT_LA_TUONG.Text, TXT_LA_CUADI.Text, TXT_LA_CUASO.Text, TXT_LA_COT.Text, TXT_LA_SAN.Text, TXT_LA_TRAN.Text, TXT_LA_OP.Text, TXT_LA_LOTHUNG.Text, TXT_LA_TRATNGOAI.Text, TXT_LA_KT_KHAC.Text, TXT_LA_DAM.Text, TXT_LA_MELRONIA.Text, txt_baove_thep_mong.Text}
            mdl_setup_sxcad.Save_Text_Config_Safe(values)
        Catch ex As System.Exception
            mdl_setup_sxcad.Log_Error_SXC("Error in Save_Data_text_sxcad", ex)
        End Try
    End Sub

    Sub Open_Data_text_sxcad()
        Try
            ' Load From Config
            If Not mdl_setup_sxcad.IsConfigLoaded Then mdl_setup_sxcad.Load_SXC_Config()

            TXT_LA_BETONG.Text = mdl_setup_sxcad.LA_BT1
            TXT_LA_THEPCHINH.Text = mdl_setup_sxcad.LA_TC1
            TXT_LA_THEPDAI.Text = mdl_setup_sxcad.LA_TD1
            TXT_LA_TEXT.Text = mdl_setup_sxcad.LA_TEXT1
            TXT_LA_NETCAT.Text = mdl_setup_sxcad.LA_MC1
            TXT_LA_KHAC.Text = mdl_setup_sxcad.LA_KHAC1
            TXT_LA_TEXTMC.Text = mdl_setup_sxcad.LA_TEXT_MC1
            TXT_LA_TIMTRUC.Text = mdl_setup_sxcad.LA_TRUC1
            TXT_LA_DIM.Text = mdl_setup_sxcad.LA_DIM1
            TXT_LA_DUT.Text = mdl_setup_sxcad.LA_DUT1
            ' This assignment triggers the text height and dimension chain, but the next two lines
            ' then set the stored values, so the saved numbers win.
            txt_tyle_ChiTiet.Text = CStr(mdl_setup_sxcad.sxc_TyLe1)
            txt_caochu.Text = CStr(mdl_setup_sxcad.sxc_CaoChu1)
            txt_kc2dim.Text = CStr(mdl_setup_sxcad.sxc_2Dim1)
            txt_chu_shop_thep.Text = CStr(mdl_setup_sxcad.sxc_CaoChuShop1)
            txt_cao_luoi_truc.Text = CStr(mdl_setup_sxcad.sxc_CaoChuMatBang1)
            txt_baove_thep.Text = CStr(mdl_setup_sxcad.sxc_bvthep1)
            txt_hatch_bt.Text = CStr(mdl_setup_sxcad.sxc_TyLeHatch1)
            txt_Neo_thep.Text = CStr(mdl_setup_sxcad.sxc_NeoThep1)
            txt_thep_chan_Cot.Text = CStr(mdl_setup_sxcad.sxc_DaiThepChan1)
            txt_ky_hieu_rai_thep.Text = mdl_setup_sxcad.sxc_a1
            ' Only "1" selects rdb_text_manh; any other value, including an empty one, selects
            ' rdb_text_day.
            Select Case mdl_setup_sxcad.DayManh1
                Case "1"
                    rdb_text_manh.Checked = True
                    rdb_text_day.Checked = False
                Case Else
                    rdb_text_manh.Checked = False
                    rdb_text_day.Checked = True
            End Select
            TXT_LA_TUONG.Text = mdl_setup_sxcad.LA_TUONG1
            TXT_LA_CUADI.Text = mdl_setup_sxcad.LA_CUADI1
            TXT_LA_CUASO.Text = mdl_setup_sxcad.LA_CUASO1
            TXT_LA_COT.Text = mdl_setup_sxcad.LA_COT1
            TXT_LA_SAN.Text = mdl_setup_sxcad.LA_SAN1
            TXT_LA_TRAN.Text = mdl_setup_sxcad.LA_TRAN1
            TXT_LA_OP.Text = mdl_setup_sxcad.LA_OP1
            TXT_LA_LOTHUNG.Text = mdl_setup_sxcad.LA_LOTHUNG1
            TXT_LA_TRATNGOAI.Text = mdl_setup_sxcad.LA_TRATNGOAI1
            TXT_LA_KT_KHAC.Text = mdl_setup_sxcad.LA_KT_KHAC1
            TXT_LA_DAM.Text = mdl_setup_sxcad.LA_DAM1
            TXT_LA_MELRONIA.Text = mdl_setup_sxcad.LA_LANHTO1
            txt_baove_thep_mong.Text = CStr(mdl_setup_sxcad.sxc_bvthepmong1)
        Catch ex As System.Exception
            mdl_setup_sxcad.Log_Error_SXC("Error in Open_Data_text_sxcad", ex)
        End Try
    End Sub

    Sub Save_default_Ssetup_text_sxcad()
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
            ' Setting "25" fires the chain: height becomes 62.5 and spacing becomes 125. Setting
            ' height to the same "62.5" fires no event, and the explicit "150" below then replaces
            ' 125.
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

            ' Saved from literals rather than read back from the boxes, so a TextChanged side
            ' effect cannot change what is stored. The "2" at index 20 matches rdb_text_day being
            ' checked above.
            Dim values As String() = {"LA.BT", "LA.TC", "LA.TD", "LA.TEXT", "LA.MC", "LA.KHAC", "LA.TEXT.MC", "LA.TRUC", "LA.DIM", "LA.DUT", "25", "62.5", "150", "200", "300", "25", "50", "30", "300", "a", "2", "SXC.TUONG", "SXC.CUA.DI", "SXC.CUA.SO", "SXC.COT", "SXC.SAN", "SXC.TRAN", "SXC.OP", "SXC.LOTHUNG", "SXC.TRAT.NGOAI", "SXC.KHAC", "SXC.DAM", "SXC.MELRONIA", "50"}
            mdl_setup_sxcad.Save_Text_Config_Safe(values)
        Catch ex As System.Exception
            mdl_setup_sxcad.Log_Error_SXC("Error in Save_default_Ssetup_text_sxcad", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Uses late binding on AutoCAD's COM application object to read and write the support path.
    ''' The path is appended only when no existing entry matches, so repeated calls never add it
    ''' twice. Entries are compared after trimming spaces and trailing backslashes, ignoring case,
    ''' so "...\Font_sxcad\fonts\" counts as a match.
    ''' </summary>
    Public Shared Sub GetPathSupport()
        ' Lấy đường dẫn thư mục Font_sxcad từ thư mục chính của ứng dụng
        Dim formMainPath As String = molFunc.Return_App_Path() & "Font_sxcad\fonts"
        ' Thêm đường dẫn thư mục Font_sxcad vào SupportPath của AutoCAD
        Dim objAcad As Object
        objAcad = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication
        Dim currentSupportPath As String = Convert.ToString(objAcad.preferences.Files.SupportPath)
        Dim found As Boolean = False
        Dim paths() As String = currentSupportPath.Split(New Char() {";"c})


        For Each p As String In paths
            If String.Equals(p.Trim().TrimEnd("\"c), formMainPath.TrimEnd("\"c), StringComparison.OrdinalIgnoreCase) Then
                found = True
                Exit For
            End If
        Next

        If Not found Then
            ' If the current support path is empty, the result starts with ";" followed by the
            ' font folder.
            objAcad.preferences.Files.SupportPath = currentSupportPath & ";" & formMainPath
        End If
    End Sub

    ''' <summary>
    ''' Column 1 holds the command description and column 2 the shortcut; the selection handler and
    ''' bSuaLuu_Click read SubItems(1) and SubItems(2) by those positions.
    ''' </summary>
    Sub DocLenhTatLV()
        With lv_tenLenh.Columns
            .Clear()
            .Add("STT", 50)
            .Add("Tên lệnh", 300)
            .Add("Ký hiệu", 100)
        End With

        lv_tenLenh.View = View.Details
        lv_tenLenh.FullRowSelect = True

        cmdList = SLT.LoadCommandsFromLsp(pathlispFile)
        SLT.AddLenhTatVaoLV(cmdList, lv_tenLenh)
    End Sub

    Private Sub lv_tenLenh_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lv_tenLenh.SelectedIndexChanged
        Try
            Dim lv As ListView = sender
            ' The focused item is used rather than SelectedItems, so the text boxes follow the row
            ' that has keyboard focus.
            If lv.FocusedItem IsNot Nothing Then
                Dim selectedIndex As Integer = lv.FocusedItem.Index
                If selectedIndex >= 0 Then
                    MotaLenh.Text = lv.Items(selectedIndex).SubItems(1).Text
                    lenhTat.Text = lv.Items(selectedIndex).SubItems(2).Text
                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            mdl_setup_sxcad.Log_Error_SXC("Error in lv_tenLenh_SelectedIndexChanged", ex)
            MessageBox.Show("Có lỗi xảy ra: " & ex.Message)
        End Try
    End Sub
    Private Sub bSuaLuu_Click(sender As Object, e As EventArgs) Handles bSuaLuu.Click
        Try
            ' The check uses SelectedItems, but the row that gets edited is taken from FocusedItem
            ' on the next line.
            If lv_tenLenh.SelectedItems.Count = 0 Then
                MsgBox("Bạn chưa chọn lệnh để sửa.", MsgBoxStyle.OkOnly, "Thông báo!")
                Exit Sub
            End If

            Dim selectedIndex As Integer = lv_tenLenh.FocusedItem.Index
            Dim newCmdName As String = lenhTat.Text.Trim()

            ' Kiểm tra tên tồn tại (bỏ dòng được chọn)
            Dim isExist As Boolean = False
            ' A clash test against every other row, ignoring case: renaming to "ab" is refused if
            ' another command already has "AB". Matching the row's own current code is allowed.
            For i As Integer = 0 To cmdList.Count - 1
                If i = selectedIndex Then Continue For ' Bỏ qua dòng đang sửa
                If String.Equals(cmdList(i).Code, newCmdName, StringComparison.OrdinalIgnoreCase) Then
                    isExist = True
                    Exit For
                End If
            Next

            If isExist Then
                MsgBox("Tên lệnh đã tồn tại. Chọn lệnh tắt khác.", MsgBoxStyle.OkOnly, "Thông báo!")
                Exit Sub
            End If

            ' The list view and cmdList are updated before the file is touched. If writing the
            ' file fails afterwards, both still show the new name.
            lv_tenLenh.Items(selectedIndex).SubItems(2).Text = newCmdName ' Cập nhật giao diện
            Dim oldName As String = cmdList(selectedIndex).Code
            cmdList(selectedIndex).Code = newCmdName ' Cập nhật list

            Dim lines As List(Of String) = New List(Of String)(System.IO.File.ReadAllLines(pathlispFile))

            For i As Integer = 0 To lines.Count - 1
                ' Only a line holding exactly "(defun c:" plus the old name plus "()" matches, and
                ' only the first such line is changed. The part up to and including the colon of
                ' the match is kept, the old name is replaced by the new one, and the rest of the
                ' line stays as it was.
                If lines(i).Contains("(defun c:" & oldName & "()") Then
                    ' Example: for oldName "AB", the line "(defun c:AB() ...)" gives posColon as
                    ' the match start plus 9, so the result is "(defun c:XY() ...)". Everything
                    ' before the match and after "AB" is kept.
                    Dim posColon As Integer = lines(i).IndexOf("(defun c:" & oldName & "()") + "(defun c:".Length
                    Dim updatedLine As String = lines(i).Substring(0, posColon) & newCmdName & lines(i).Substring(posColon + oldName.Length)
                    lines(i) = updatedLine
                    cmdList(selectedIndex).RawDefun = updatedLine
                    Exit For
                End If
            Next

            ' The whole file is rewritten even if no defun line matched, in which case its content
            ' is unchanged.
            IO.File.WriteAllLines(pathlispFile, lines)

            Dim docMgr As Autodesk.AutoCAD.ApplicationServices.DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = docMgr.MdiActiveDocument
            ' With no active document the method stops here. The file is already saved, but it is
            ' not reloaded and no success message is shown.
            If doc Is Nothing Then Exit Sub

            If Not IO.File.Exists(pathlispFile) Then
                MsgBox("File Lisp không tồn tại: " & pathlispFile)
                Exit Sub
            End If

            ' Forward slashes avoid backslash escapes inside the LISP string. The trailing
            ' carriage return submits the (load ...) expression so the renamed command becomes
            ' active in the current drawing.
            Dim safePath As String = pathlispFile.Replace("\", "/")
            Dim command As String = "(load " & Chr(34) & safePath & Chr(34) & ") " & vbCr
            doc.SendStringToExecute(command, True, False, False)

            MsgBox("Đã sửa tên lệnh tắt thành công.", MsgBoxStyle.OkOnly, "Thông báo")

        Catch ex As System.Exception
            mdl_setup_sxcad.Log_Error_SXC("Error in bSuaLuu_Click", ex)
            MessageBox.Show("Lỗi: " & ex.Message)
        End Try
    End Sub

End Class

' Dialog that edits reinforcement and drawing settings held in the module-level SYS_ globals,
' checking each value as it is typed and committing on OK or on the defaults button. Each text box
' has its own TextChanged check. Outside config loading, that check rejects a bad value with a
' message and puts back the box's current global. The handlers never write the globals themselves.
' OK re-checks that the boxes hold numbers, converts them into the globals, saves through
' molFile.Save_Config_Info and writes option strings under the registry key REGEDIT_MD. The
' defaults button does the same with fixed values, four picture boxes open links and grow by a
' tenth while hovered, and the form's settings are restored on load and saved on closing.
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Drawing
Imports System.Windows.Forms
Imports System.io
Imports Autodesk.AutoCAD.EditorInput 'Su dung cac lenh tuong tac voi nguoi dung
Imports Autodesk.AutoCAD.Colors
Imports Exception = Autodesk.AutoCAD.Runtime.Exception
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Internal
Imports Autodesk.AutoCAD.Internal.Utils
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports sxcad.mdl_sxcad_chung
Imports sxcad.mdlMain
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.LayerManager
Imports sxcad.Module_sxcad

Public Class frmConfig_san
    ''' <summary>
    ''' Val reads the leading number of the text and the result is rounded into an Integer. So
    ''' "12abc" gives 12, "abc" or empty text gives 0, and "-0.4" rounds to 0 and passes. Only a
    ''' value that rounds below zero is rejected, and the next six boxes follow the same &gt;= 0
    ''' pattern.
    ''' </summary>
    Private Sub txtLov_top_TextChanged(sender As Object, e As EventArgs) Handles txtLov_top.TextChanged
        ' SYS_Load_File_Status is set while values are being loaded, so filling the boxes then
        ' raises no messages.
        If SYS_Load_File_Status Then Exit Sub
        With txtLov_top
            Dim iVal As Integer = Val(.Text)
            If iVal < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                ' Putting back the global's value raises TextChanged again, and the restored text
                ' goes through this same check.
                .Text = SYS_Bar_Lov_Top
                ' Selecting the text and focusing the box lets the user type over the restored
                ' value at once.
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtLov_Bottom_TextChanged(sender As Object, e As EventArgs) Handles txtLov_Bottom.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtLov_Bottom
            Dim iVal As Integer = Val(.Text)
            If iVal < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lov_Bottom
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtLoc_top_TextChanged(sender As Object, e As EventArgs) Handles txtLoc_top.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtLoc_top
            Dim iVal As Integer = Val(.Text)
            If iVal < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Loc_Top
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtLoc_bottom_TextChanged(sender As Object, e As EventArgs) Handles txtLoc_bottom.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtLoc_bottom
            Dim iVal As Integer = Val(.Text)
            If iVal < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Loc_Bottom
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtLod_top_TextChanged(sender As Object, e As EventArgs) Handles txtLod_top.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtLod_top
            Dim iVal As Integer = Val(.Text)
            If iVal < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lod_Top
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtLod_bottom_TextChanged(sender As Object, e As EventArgs) Handles txtLod_bottom.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtLod_bottom
            Dim iVal As Integer = Val(.Text)
            If iVal < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lod_Bottom
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    ''' <summary>
    ''' The handler is named txtL_Add but the Handles clause wires it to txtLo_Add; the wiring, not
    ''' the name, decides which box it checks.
    ''' </summary>
    Private Sub txtL_Add_TextChanged(sender As Object, e As EventArgs) Handles txtLo_Add.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtLo_Add
            Dim iVal As Integer = Val(.Text)
            If iVal < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lo_Add
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    ''' <summary>
    ''' From here the rule is &gt; 0, so zero is rejected too. Because Val of empty text is 0,
    ''' clearing the box to retype it shows the message and restores the stored value. For example,
    ''' "0.4" rounds to 0 and is rejected, while "0.6" rounds to 1 and is kept.
    ''' </summary>
    Private Sub txtTypical_Conke_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Conke_Fi.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Conke_Fi
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_CONKE_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_Conke_A_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Conke_A.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Conke_A
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_CONKE_A1
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_Bar_Top_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Top_Fi.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Bar_Top_Fi
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Top_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_Bar_Top_Len_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Top_Len.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Bar_Top_Len
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Top_Len
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_Bar_Mid_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_Fi.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Bar_Mid_Fi
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_Bar_Mid_A_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_A.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Bar_Mid_A
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_A
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_Bar_Mid_Len_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_Len.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Bar_Mid_Len
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Len
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_Bar_Mid_Stirrup_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_Stirrup_Fi.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Bar_Mid_Stirrup_Fi
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Stirrup_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_Bar_Mid_Stirrup_A_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Mid_Stirrup_A.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Bar_Mid_Stirrup_A
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Stirrup_A
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_STI_Sub_Fi_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_STI_Sub_Fi.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_STI_Sub_Fi
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_STIRRUP_SUB_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_STI_Sub_A_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_STI_Sub_A.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_STI_Sub_A
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_STIRRUP_SUB_A
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_Bar_Bottom_Div_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_Bar_Bottom_Div.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_Bar_Bottom_Div
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Div_Bottom
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub txtTypical_HoopL_TextChanged(sender As Object, e As EventArgs) Handles txtTypical_HoopL.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTypical_HoopL
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Hoop_Lenght_Min
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    ''' <summary>
    ''' Checked as an Integer here but committed with CDec in OK. So "0.5" rounds to 0 and is
    ''' rejected, while "1.5" rounds to 2, passes, and is later saved as 1.5.
    ''' </summary>
    Private Sub txtTK_Chieu_dai_noi_chong_TextChanged(sender As Object, e As EventArgs) Handles txtTK_Chieu_dai_noi_chong.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtTK_Chieu_dai_noi_chong
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_TK_Chieu_dai_noi_chong
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    ''' <summary>
    ''' Only the length is tested: empty text is restored from SYS_MISC_ASymbol, and any non-empty
    ''' text is kept as typed, whatever its length.
    ''' </summary>
    Private Sub txtMISC_ASymbol_TextChanged(sender As Object, e As EventArgs) Handles txtMISC_ASymbol.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtMISC_ASymbol
            Dim iVal As Integer = Len(.Text)
            If iVal = 0 Then
                MsgBox("Ký hiệu khoảng cách phải là 1 ký tự!", vbCritical, "Thông báo!")
                .Text = SYS_MISC_ASymbol
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub
    ''' <summary>
    ''' With the &gt; 0 rule, a scale that rounds to 0, such as "0.3", is put back before OK can
    ''' read it.
    ''' </summary>
    Private Sub txtMISC_Draw_Scale_TextChanged(sender As Object, e As EventArgs) Handles txtMISC_Draw_Scale.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtMISC_Draw_Scale
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Draw_Scale
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub

    ''' <summary>
    ''' OK copies every box into its SYS_ global, saves the config file, writes the stirrup-note and
    ''' option choices under REGEDIT_MD, then closes. The boxes are checked first, and on empty or
    ''' non-numeric text nothing is assigned or saved.
    ''' </summary>
    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        ' IsNumeric fails on empty or non-numeric text, so the loop stops at the first such box in
        ' this order and nothing below runs. txtMISC_ASymbol is left out because it holds text.
        ' The three txtTypical_Bar_Div_Top boxes and txtTypical_Bar_Mid_H have no TextChanged
        ' check in this class, so this loop is their only test and it lets negative numbers
        ' through.
        For Each t As TextBox In {txtLov_top, txtLov_Bottom, txtLoc_top, txtLoc_bottom, txtLod_top, txtLod_bottom, txtLo_Add, txtTypical_Conke_Fi, txtTypical_Conke_A, txtTypical_Bar_Top_Fi, txtTypical_Bar_Top_Len, txtTypical_Bar_Mid_Fi, txtTypical_Bar_Mid_A, txtTypical_Bar_Mid_Len, txtTypical_Bar_Mid_Stirrup_Fi, txtTypical_Bar_Mid_Stirrup_A, txtTypical_STI_Sub_Fi, txtTypical_STI_Sub_A, txtTypical_Bar_Bottom_Div, txtTypical_Bar_Div_Top_1, txtTypical_Bar_Div_Top_2, txtTypical_Bar_Div_Top_3, txtTypical_HoopL, txtTK_Chieu_dai_noi_chong, txtMISC_Draw_Scale, txtMISC_Ao, txtTypical_Bar_Mid_H}
            If Not IsNumeric(t.Text) Then
                MsgBox("Giá trị nhập cần là số", vbCritical, "Thông báo!")
                t.SelectAll()
                t.Focus()
                Exit Sub
            End If
        Next

        ' CInt rounds halves to even, so "2.5" becomes 2 and "3.5" becomes 4. Text that passes
        ' IsNumeric but lies outside the Integer range makes CInt throw OverflowException, and the
        ' globals assigned before that point keep their new values.
        SYS_Bar_Lov_Top = CInt(txtLov_top.Text)
        SYS_Bar_Lov_Bottom = CInt(txtLov_Bottom.Text)
        SYS_Bar_Loc_Top = CInt(txtLoc_top.Text)
        SYS_Bar_Loc_Bottom = CInt(txtLoc_bottom.Text)
        SYS_Bar_Lod_Top = CInt(txtLod_top.Text)
        SYS_Bar_Lod_Bottom = CInt(txtLod_bottom.Text)
        SYS_Bar_Lo_Add = CInt(txtLo_Add.Text)
        ' The checkbox maps to 1 when checked and 2 when clear; the defaults button pairs a
        ' cleared box with 2 in the same way.
        If chkCachTinhNeo.Checked Then
            SYS_CACH_TINH_NEO = 1
        Else
            SYS_CACH_TINH_NEO = 2
        End If

        SYS_CONKE_Fi = CInt(txtTypical_Conke_Fi.Text)
        SYS_CONKE_A1 = CInt(txtTypical_Conke_A.Text)
        SYS_CONKE_ENABLE = cConKe.Checked
        SYS_Bar_Typical_Top_Fi = CInt(txtTypical_Bar_Top_Fi.Text)
        SYS_Bar_Typical_Top_Len = CInt(txtTypical_Bar_Top_Len.Text)
        SYS_Bar_Typical_Mid_Fi = CInt(txtTypical_Bar_Mid_Fi.Text)
        SYS_Bar_Typical_Mid_A = CInt(txtTypical_Bar_Mid_A.Text)
        SYS_Bar_Typical_Mid_Len = CInt(txtTypical_Bar_Mid_Len.Text)
        SYS_Bar_Typical_Mid_Stirrup_Fi = CInt(txtTypical_Bar_Mid_Stirrup_Fi.Text)
        SYS_Bar_Typical_Mid_Stirrup_A = CInt(txtTypical_Bar_Mid_Stirrup_A.Text)
        SYS_STIRRUP_SUB_Fi = CInt(txtTypical_STI_Sub_Fi.Text)
        SYS_STIRRUP_SUB_A = CInt(txtTypical_STI_Sub_A.Text)
        SYS_Bar_Div_Bottom = CInt(txtTypical_Bar_Bottom_Div.Text)
        SYS_Bar_Div_Top_1 = CInt(txtTypical_Bar_Div_Top_1.Text)
        SYS_Bar_Div_Top_2 = CInt(txtTypical_Bar_Div_Top_2.Text)
        SYS_Bar_Div_Top_3 = CInt(txtTypical_Bar_Div_Top_3.Text)
        SYS_Hoop_Lenght_Min = CInt(txtTypical_HoopL.Text)

        ' These two use CDec and keep fractions, unlike the CInt conversions around them; for
        ' example "30.5" stays 30.5 here.
        SYS_TK_Chieu_dai_noi_chong = CDec(txtTK_Chieu_dai_noi_chong.Text)
        SYS_TK_Tru_BT_San = chkTK_Tru_BT_San.Checked
        SYS_Draw_Scale = CInt(txtMISC_Draw_Scale.Text)
        ' The symbol text is stored exactly as typed, with no conversion or numeric check.
        SYS_MISC_ASymbol = (txtMISC_ASymbol.Text)
        SYS_Bar_Ao = CDec(txtMISC_Ao.Text)
        SYS_Bar_Typical_Mid_H = CInt(txtTypical_Bar_Mid_H.Text)
        ' The save runs only after every global above is assigned; the registry values below are
        ' written afterwards by separate SetValue calls.
        molFile.Save_Config_Info()
        'luu cai dat ghi chu the
        If chb_dai_tren_PA1.Checked Then
            ' The first checked option wins in the order TREN, TREN2, DUOI, DUOI2; if none is
            ' checked, ghi_chu_the_dai_dam keeps whatever was stored before.
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "TREN")
        ElseIf chb_dai_tren_PA2.Checked Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "TREN2")
        ElseIf chb_dai_duoi_PA1.Checked Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "DUOI")
        ElseIf chb_dai_duoi_PA2.Checked Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "DUOI2")
        End If
        ' chong_phinh is written on every OK, as the string YES or NO rather than a Boolean.
        If cob_chong_phinh.Checked Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "chong_phinh", "YES")
        Else
            My.Computer.Registry.SetValue(REGEDIT_MD, "chong_phinh", "NO")
        End If
        ' The bottom-dimension option is kept both in memory and as YES or NO in the registry, so
        ' the two match after OK.
        SYS_Dim_Add_Bottom = cob_dim_add_bottom.Checked
        My.Computer.Registry.SetValue(REGEDIT_MD, "dim_add_bottom", IIf(cob_dim_add_bottom.Checked, "YES", "NO"))
        ' Close raises FormClosing, which saves the form settings under SETUP_DAM.
        Close()
    End Sub

    ''' <summary>
    ''' Cancel changes no global, file or registry value; edits in the boxes are lost with the form,
    ''' since the TextChanged checks never write the globals.
    ''' </summary>
    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Same &gt; 0 rule, though OK stores this value with CDec: "0.4" rounds to 0 and is rejected,
    ''' while "0.6" rounds to 1, passes, and is then saved as 0.6.
    ''' </summary>
    Private Sub txtMISC_Ao_TextChanged(sender As Object, e As EventArgs) Handles txtMISC_Ao.TextChanged
        If SYS_Load_File_Status Then Exit Sub
        With txtMISC_Ao
            Dim iVal As Integer = Val(.Text)
            If iVal <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Ao
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub

    ''' <summary>
    ''' Puts fixed defaults into the boxes and, separately, into the globals, then saves and closes
    ''' without going through OK. Each .Text assignment raises its TextChanged check, which every
    ''' default passes. The Integer values become text by implicit conversion.
    ''' </summary>
    Private Sub bMacDinh_Click(sender As Object, e As EventArgs) Handles bMacDinh.Click
        txtLov_top.Text = 30
        txtLov_Bottom.Text = 30
        txtLoc_top.Text = 30
        txtLoc_bottom.Text = 20
        txtLod_top.Text = 30
        txtLod_bottom.Text = 20
        txtLo_Add.Text = 10
        chkCachTinhNeo.Checked = False
        txtTypical_Conke_Fi.Text = 25
        txtTypical_Conke_A.Text = 2000
        ' SYS_CONKE_ENABLE is set directly here, since the globals block below does not repeat it.
        SYS_CONKE_ENABLE = True
        cConKe.Checked = True
        txtTypical_Bar_Top_Fi.Text = 14
        txtTypical_Bar_Top_Len.Text = 400
        txtTypical_Bar_Mid_Fi.Text = 14
        txtTypical_Bar_Mid_A.Text = 400
        txtTypical_Bar_Mid_Len.Text = 100
        txtTypical_Bar_Mid_Stirrup_Fi.Text = 8
        txtTypical_Bar_Mid_Stirrup_A.Text = 600
        txtTypical_STI_Sub_Fi.Text = 8
        txtTypical_STI_Sub_A.Text = 600
        txtTypical_Bar_Bottom_Div.Text = 8
        txtTypical_Bar_Div_Top_1.Text = 3
        txtTypical_Bar_Div_Top_2.Text = 4
        txtTypical_Bar_Div_Top_3.Text = 5
        txtTypical_HoopL.Text = 150
        txtTK_Chieu_dai_noi_chong.Text = 30
        chkTK_Tru_BT_San.Checked = True
        txtMISC_Draw_Scale.Text = 25
        txtMISC_ASymbol.Text = "a"
        txtMISC_Ao.Text = 25
        txtTypical_Bar_Mid_H.Text = 600
        ' These two controls match the registry strings written below: DUOI2 for this choice and
        ' NO for chong_phinh.
        chb_dai_duoi_PA2.Checked = True
        cob_chong_phinh.Checked = False

        ' The globals are not read back from the boxes, so any change to a default must be made in
        ' both lists. SYS_CACH_TINH_NEO = 2 matches the cleared chkCachTinhNeo above.
        SYS_Bar_Lov_Top = 30
        SYS_Bar_Lov_Bottom = 30
        SYS_Bar_Loc_Top = 30
        SYS_Bar_Loc_Bottom = 20
        SYS_Bar_Lod_Top = 30
        SYS_Bar_Lod_Bottom = 20
        SYS_Bar_Lo_Add = 10
        SYS_CACH_TINH_NEO = 2

        SYS_CONKE_Fi = 25
        SYS_CONKE_A1 = 2000
        SYS_Bar_Typical_Top_Fi = 14
        SYS_Bar_Typical_Top_Len = 400
        SYS_Bar_Typical_Mid_Fi = 14
        SYS_Bar_Typical_Mid_A = 400
        SYS_Bar_Typical_Mid_Len = 100
        SYS_Bar_Typical_Mid_Stirrup_Fi = 8
        SYS_Bar_Typical_Mid_Stirrup_A = 600
        SYS_STIRRUP_SUB_Fi = 8
        SYS_STIRRUP_SUB_A = 600
        SYS_Bar_Div_Bottom = 8
        SYS_Bar_Div_Top_1 = 3
        SYS_Bar_Div_Top_2 = 4
        SYS_Bar_Div_Top_3 = 5
        SYS_Hoop_Lenght_Min = 150
        SYS_TK_Chieu_dai_noi_chong = 30
        SYS_TK_Tru_BT_San = True
        SYS_Draw_Scale = 25
        SYS_MISC_ASymbol = "a"
        SYS_Bar_Ao = 25
        SYS_Bar_Typical_Mid_H = 600
        ' Saving comes before the registry writes, the same order as in OK.
        molFile.Save_Config_Info()

        'luu cai dat ghi chu the 
        My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "DUOI2")

        My.Computer.Registry.SetValue(REGEDIT_MD, "chong_phinh", "NO")
        ' dim_add_bottom defaults to on, with box, global and registry all set to True or YES
        ' together.
        cob_dim_add_bottom.Checked = True
        SYS_Dim_Add_Bottom = True
        My.Computer.Registry.SetValue(REGEDIT_MD, "dim_add_bottom", "YES")

        ' Closing here also fires FormClosing, so the form settings are saved as with OK.
        Close()

    End Sub

    ''' <summary>
    ''' Each picture box passes one link variable to OpenShell.
    ''' </summary>
    Private Sub pic_sxCAD_Click(sender As Object, e As EventArgs) Handles pic_sxCAD.Click
        OpenShell(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        OpenShell(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        OpenShell(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        OpenShell(link_YTB)
    End Sub
    ''' <summary>
    ''' One field serves all four picture boxes: each MouseEnter stores the box's size before
    ''' growing it and the matching MouseLeave puts it back. This works because the pointer is over
    ''' only one box at a time.
    ''' </summary>
    Private initialSize As Size
    Private Sub pic_sxCAD_MouseEnter(sender As Object, e As EventArgs) Handles pic_sxCAD.MouseEnter
        initialSize = pic_sxCAD.Size
        ' The growth is a tenth of each side, rounded to whole pixels: a 100 x 40 box gets 10 x 4
        ' more and becomes 110 x 44.
        pic_sxCAD.Size += New Size(pic_sxCAD.Width * 0.1, pic_sxCAD.Height * 0.1)
    End Sub

    Private Sub pic_sxCAD_MouseLeave(sender As Object, e As EventArgs) Handles pic_sxCAD.MouseLeave
        pic_sxCAD.Size = initialSize
    End Sub
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub
    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub
    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub
    Private Sub frmConfig_san_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Runs when the dialog opens, before the user sees it.
        RestoreFormSetting(Me) 'Lay kich thuoc form
    End Sub
    ''' <summary>
    ''' The handler name does not match this form; the Handles clause binds it here. It runs on
    ''' every close path (OK, defaults, Cancel or the window's close button) and saves under the key
    ''' SETUP_DAM.
    ''' </summary>
    Private Sub Main_mong_doi_FormClosing(sender As Object, e As EventArgs) Handles MyBase.FormClosing
        SaveFormSertting(Me, "SETUP_DAM")
    End Sub

End Class

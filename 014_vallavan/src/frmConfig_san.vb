''' <summary>
''' A settings form for module-level SYS_ values. Its text boxes and check boxes show those values
''' and let the user edit them. Each text box's TextChanged handler checks the text as it is typed
''' and, on a bad value, puts back the matching SYS_ value. butOK and btnDong copy every control
''' back into the SYS_ globals and then call Save_Config_Info; butOK also writes one registry value.
''' butCancel closes without touching the globals. Panel1 works as a drag handle that moves the form
''' within the virtual screen, and four picture boxes pass link values to Process.Start and grow
''' while the mouse hovers over them.
''' </summary>
Public Class frmConfig_san
    ''' <summary>
    ''' True from Panel1 MouseDown until Panel1 MouseUp; MouseMove moves the form only while it is
    ''' set.
    ''' </summary>
    Private drag As Boolean = False
    ''' <summary>
    ''' Cursor position in screen coordinates when the drag starts. It comes from Cursor.Position
    ''' rather than e.Location, so it stays a fixed reference while the form moves under the cursor.
    ''' </summary>
    Private dragCursor As Point
    ''' <summary>
    ''' Form Location when the drag starts; each MouseMove sets the location to this point plus the
    ''' cursor's offset from dragCursor.
    ''' </summary>
    Private dragForm As Point
    ''' <summary>
    ''' Size of the hovered picture box before it grows. One field serves all four boxes, which
    ''' works because each MouseEnter is paired with its own MouseLeave before another box is
    ''' entered.
    ''' </summary>
    Private initialSize As Size
    ''' <summary>
    ''' Rejects only negative numbers. Val reads the leading numeric part of the text, and the
    ''' Double it returns is rounded to Integer, so "-3" is rejected while "", "abc" and "-0.4" all
    ''' become 0 and pass.
    ''' </summary>
    Private Sub txtLov_top_TextChanged(sender As System.Object,
                                       e As System.EventArgs) Handles txtLov_top.TextChanged
        ' While SYS_Load_File_Status is True the check is skipped, so text put into the box while
        ' the flag is set raises no message box, whatever it holds.
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If
        With txtLov_top
            ' Val stops at the first character it cannot read, so "12mm" gives 12 and passes; the
            ' raw text, not 12, is what butOK later copies.
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                ' Restores the last value held in SYS_Bar_Lov_Top, not the text from before the
                ' last keystroke, because the globals change only in butOK and btnDong. Assigning
                ' Text raises TextChanged again, which checks the restored text.
                .Text = SYS_Bar_Lov_Top
                ' SelectAll comes before Focus so the next keystroke replaces the whole restored
                ' value instead of adding to it.
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same zero-or-more rule, restoring SYS_Bar_Lov_Bottom. Typing "-" alone gives Val 0 and
    ''' passes; the message appears only once the text becomes "-5".
    ''' </summary>
    Private Sub txtLov_Bottom_TextChanged(sender As System.Object,
                                       e As System.EventArgs) Handles txtLov_Bottom.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If
        With txtLov_Bottom
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lov_Bottom
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same zero-or-more check for txtLoc_top. Each handler names its own box through With and its
    ''' own global in the restore line, so a copied handler must change both.
    ''' </summary>
    Private Sub txtLoc_top_TextChanged(sender As System.Object,
                                       e As System.EventArgs) Handles txtLoc_top.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtLoc_top
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Loc_Top
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Zero-or-more check for txtLoc_bottom, restoring SYS_Bar_Loc_Bottom.
    ''' </summary>
    Private Sub txtLoc_bottom_TextChanged(sender As System.Object,
                                       e As System.EventArgs) Handles txtLoc_bottom.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtLoc_bottom
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Loc_Bottom
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Zero-or-more check for txtLod_top, restoring SYS_Bar_Lod_Top.
    ''' </summary>
    Private Sub txtLod_top_TextChanged(sender As System.Object,
                                       e As System.EventArgs) Handles txtLod_top.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If
        With txtLod_top
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lod_Top
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Zero-or-more check for txtLod_bottom, restoring SYS_Bar_Lod_Bottom.
    ''' </summary>
    Private Sub txtLod_bottom_TextChanged(sender As System.Object,
                                       e As System.EventArgs) Handles txtLod_bottom.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtLod_bottom
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lod_Bottom
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' The method name says txtL_Add, but the Handles clause binds it to txtLo_Add, so renaming the
    ''' method does not change which box it checks.
    ''' </summary>
    Private Sub txtL_Add_TextChanged(sender As System.Object,
                                     e As System.EventArgs) Handles txtLo_Add.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtLo_Add
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri < 0 Then
                MsgBox("Giá trị nhập cần >=0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Lo_Add
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' From here on most handlers use the stricter rule Gia_Tri &lt;= 0, so zero and empty text are
    ''' rejected too. Backspacing the box empty shows the message and restores SYS_CONKE_Fi.
    ''' </summary>
    Private Sub txtTypical_Conke_Fi_TextChanged(sender As System.Object,
                                                e As System.EventArgs) _
                                               Handles txtTypical_Conke_Fi.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Conke_Fi
            Dim Gia_Tri As Integer = Val(.Text)
            ' Rounding happens before the test: "0.4" becomes 0 and is rejected, while "0.6"
            ' becomes 1 and passes with its text kept as "0.6".
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_CONKE_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_Conke_A; on failure it restores SYS_CONKE_A1, whose
    ''' name does not follow the box name.
    ''' </summary>
    Private Sub txtTypical_Conke_A_TextChanged(sender As System.Object,
                                               e As System.EventArgs) _
                                              Handles txtTypical_Conke_A.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Conke_A
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_CONKE_A1
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_Bar_Top_Fi, restoring SYS_Bar_Typical_Top_Fi.
    ''' </summary>
    Private Sub txtTypical_Bar_Top_Fi_TextChanged(sender As System.Object,
                                                  e As System.EventArgs) _
                                                 Handles txtTypical_Bar_Top_Fi.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Bar_Top_Fi
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Top_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_Bar_Top_Len, restoring SYS_Bar_Typical_Top_Len.
    ''' </summary>
    Private Sub txtTypical_Bar_Top_Len_TextChanged(sender As System.Object,
                                                   e As System.EventArgs) _
                                                  Handles txtTypical_Bar_Top_Len.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Bar_Top_Len
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Top_Len
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_Bar_Mid_Fi, restoring SYS_Bar_Typical_Mid_Fi.
    ''' </summary>
    Private Sub txtTypical_Bar_Mid_Fi_TextChanged(sender As System.Object,
                                                  e As System.EventArgs) _
                                                Handles txtTypical_Bar_Mid_Fi.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Bar_Mid_Fi
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_Bar_Mid_A, restoring SYS_Bar_Typical_Mid_A.
    ''' </summary>
    Private Sub txtTypical_Bar_Mid_A_TextChanged(sender As System.Object,
                                                 e As System.EventArgs) _
                                                Handles txtTypical_Bar_Mid_A.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Bar_Mid_A
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_A
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_Bar_Mid_Len, restoring SYS_Bar_Typical_Mid_Len.
    ''' </summary>
    Private Sub txtTypical_Bar_Mid_Len_TextChanged(sender As System.Object,
                                                   e As System.EventArgs) _
                                                    Handles txtTypical_Bar_Mid_Len.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Bar_Mid_Len
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Len
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_Bar_Mid_Stirrup_Fi, restoring
    ''' SYS_Bar_Typical_Mid_Stirrup_Fi.
    ''' </summary>
    Private Sub txtTypical_Bar_Mid_Stirrup_Fi_TextChanged(sender As System.Object,
                                                          e As System.EventArgs) _
                                                         Handles txtTypical_Bar_Mid_Stirrup_Fi.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Bar_Mid_Stirrup_Fi
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Stirrup_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_Bar_Mid_Stirrup_A, restoring
    ''' SYS_Bar_Typical_Mid_Stirrup_A.
    ''' </summary>
    Private Sub txtTypical_Bar_Mid_Stirrup_A_TextChanged(sender As System.Object,
                                                         e As System.EventArgs) _
                                                    Handles txtTypical_Bar_Mid_Stirrup_A.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Bar_Mid_Stirrup_A
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Typical_Mid_Stirrup_A
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_STI_Sub_Fi; it restores SYS_STIRRUP_SUB_Fi, whose
    ''' name differs from the box name.
    ''' </summary>
    Private Sub txtTypical_STI_Sub_Fi_TextChanged(sender As System.Object,
                                                  e As System.EventArgs) _
                                               Handles txtTypical_STI_Sub_Fi.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_STI_Sub_Fi
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_STIRRUP_SUB_Fi
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_STI_Sub_A, restoring SYS_STIRRUP_SUB_A.
    ''' </summary>
    Private Sub txtTypical_STI_Sub_A_TextChanged(sender As System.Object,
                                                 e As System.EventArgs) _
                                                 Handles txtTypical_STI_Sub_A.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_STI_Sub_A
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_STIRRUP_SUB_A
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_Bar_Bottom_Div, restoring SYS_Bar_Div_Bottom.
    ''' </summary>
    Private Sub txtTypical_Bar_Bottom_Div_TextChanged(sender As System.Object,
                                                      e As System.EventArgs) _
                                           Handles txtTypical_Bar_Bottom_Div.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_Bar_Bottom_Div
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Div_Bottom
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTypical_HoopL, restoring SYS_Hoop_Lenght_Min (spelled as it
    ''' stands).
    ''' </summary>
    Private Sub txtTypical_HoopL_TextChanged(sender As System.Object,
                                             e As System.EventArgs) _
                                         Handles txtTypical_HoopL.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTypical_HoopL
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Hoop_Lenght_Min
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for txtTK_Chieu_dai_noi_chong, restoring the global of the same
    ''' suffix.
    ''' </summary>
    Private Sub txtTK_Chieu_dai_noi_chong_TextChanged(sender As System.Object,
                                                      e As System.EventArgs) _
                                             Handles txtTK_Chieu_dai_noi_chong.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtTK_Chieu_dai_noi_chong
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_TK_Chieu_dai_noi_chong
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Tests length, not value: only empty text is rejected and replaced by SYS_MISC_ASymbol, and
    ''' text of any nonzero length passes.
    ''' </summary>
    Private Sub txtMISC_ASymbol_TextChanged(sender As System.Object,
                                            e As System.EventArgs) _
                                          Handles txtMISC_ASymbol.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtMISC_ASymbol
            Dim IS_Text As Integer = Len(.Text)
            If IS_Text = 0 Then
                MsgBox("Ký hiệu khoảng cách phải là 1 ký tự!", vbCritical, "Thông báo!")
                .Text = SYS_MISC_ASymbol
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Greater-than-zero check for the drawing scale box. A scale typed as "0.3" rounds to 0 and is
    ''' rejected.
    ''' </summary>
    Private Sub txtMISC_Draw_Scale_TextChanged(sender As System.Object,
                                               e As System.EventArgs) _
                                          Handles txtMISC_Draw_Scale.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtMISC_Draw_Scale
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Draw_Scale
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Copies every control into its SYS_ global, saves, closes, then records the chb_dai_tren
    ''' choice in the registry. The copy list matches btnDong_Click line for line, so a new setting
    ''' must be added to both.
    ''' </summary>
    Private Sub butOK_Click(sender As System.Object,
                            e As System.EventArgs) Handles butOK.Click
        SYS_Bar_Lov_Top = txtLov_top.Text
        SYS_Bar_Lov_Bottom = txtLov_Bottom.Text
        SYS_Bar_Loc_Top = txtLoc_top.Text
        SYS_Bar_Loc_Bottom = txtLoc_bottom.Text
        SYS_Bar_Lod_Top = txtLod_top.Text
        SYS_Bar_Lod_Bottom = txtLod_bottom.Text
        SYS_Bar_Lo_Add = txtLo_Add.Text
        ' The check box maps to 1 when ticked and 2 otherwise, so SYS_CACH_TINH_NEO never gets any
        ' other value from this form.
        If chkCachTinhNeo.Checked = True Then
            SYS_CACH_TINH_NEO = 1
        Else
            SYS_CACH_TINH_NEO = 2
        End If
        SYS_CONKE_Fi = txtTypical_Conke_Fi.Text
        SYS_CONKE_A1 = txtTypical_Conke_A.Text
        SYS_Bar_Typical_Top_Fi = txtTypical_Bar_Top_Fi.Text
        SYS_Bar_Typical_Top_Len = txtTypical_Bar_Top_Len.Text
        SYS_Bar_Typical_Mid_Fi = txtTypical_Bar_Mid_Fi.Text
        SYS_Bar_Typical_Mid_A = txtTypical_Bar_Mid_A.Text
        SYS_Bar_Typical_Mid_Len = txtTypical_Bar_Mid_Len.Text
        SYS_Bar_Typical_Mid_Stirrup_Fi = txtTypical_Bar_Mid_Stirrup_Fi.Text
        SYS_Bar_Typical_Mid_Stirrup_A = txtTypical_Bar_Mid_Stirrup_A.Text
        SYS_STIRRUP_SUB_Fi = txtTypical_STI_Sub_Fi.Text
        SYS_STIRRUP_SUB_A = txtTypical_STI_Sub_A.Text
        SYS_Bar_Div_Bottom = txtTypical_Bar_Bottom_Div.Text
        SYS_Bar_Div_Top_1 = txtTypical_Bar_Div_Top_1.Text
        SYS_Bar_Div_Top_2 = txtTypical_Bar_Div_Top_2.Text
        SYS_Bar_Div_Top_3 = txtTypical_Bar_Div_Top_3.Text
        SYS_Hoop_Lenght_Min = txtTypical_HoopL.Text
        SYS_TK_Chieu_dai_noi_chong = txtTK_Chieu_dai_noi_chong.Text
        ' Unlike chkCachTinhNeo, this check box's Boolean state is stored as it is.
        SYS_TK_Tru_BT_San = chkTK_Tru_BT_San.Checked
        SYS_Draw_Scale = txtMISC_Draw_Scale.Text
        SYS_MISC_ASymbol = txtMISC_ASymbol.Text
        SYS_Bar_Ao = txtMISC_Ao.Text
        ' All globals are assigned first, so the complete set is in place before Save_Config_Info
        ' is called.
        Call Save_Config_Info()
        ' Close does not end the handler, so the lines after it still run and the registry is
        ' written after the form starts closing.
        Me.Close()
        ' Writes "TREN" when chb_dai_tren is ticked and "DUOI" otherwise, under the value name
        ' ghi_chu_the_dai_dam in key REGEDIT_MD. Only butOK writes this value.
        If Me.chb_dai_tren.Checked = True Then
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "TREN")
        Else
            My.Computer.Registry.SetValue(REGEDIT_MD, "ghi_chu_the_dai_dam", "DUOI")
        End If
    End Sub

    ''' <summary>
    ''' Closes without copying anything. The TextChanged handlers only read the globals, so the SYS_
    ''' values stay as they were before the form was edited.
    ''' </summary>
    Private Sub butCancel_Click(sender As System.Object,
                                e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Same greater-than-zero rule for txtMISC_Ao, restoring SYS_Bar_Ao, which butOK and btnDong
    ''' fill from this box.
    ''' </summary>
    Private Sub txtMISC_Ao_TextChanged(sender As System.Object,
                                       e As System.EventArgs) Handles txtMISC_Ao.TextChanged
        If SYS_Load_File_Status = True Then
            Exit Sub
        End If

        With txtMISC_Ao
            Dim Gia_Tri As Integer = Val(.Text)
            If Gia_Tri <= 0 Then
                MsgBox("Giá trị nhập cần > 0", vbCritical, "Thông báo!")
                .Text = SYS_Bar_Ao
                .SelectAll()
                .Focus()
                Exit Sub
            End If
        End With

    End Sub

    ''' <summary>
    ''' Ends the drag; later MouseMove events over Panel1 leave the form where it is.
    ''' </summary>
    Private Sub Panel1_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    ''' <summary>
    ''' Reads the virtual screen bounds on every move, so the clamp follows the current monitor
    ''' layout. The form moves only while drag is set.
    ''' </summary>
    Private Sub Panel1_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove
        Dim screenBounds = SystemInformation.VirtualScreen
        Dim screenWidth = SystemInformation.VirtualScreen.Width
        Dim screenHeight = SystemInformation.VirtualScreen.Height
        If drag Then
            ' The offset is taken in screen coordinates. For example, pressing at (500, 300) with
            ' the form at (200, 100) and moving to (540, 310) gives diff (40, 10) and finish (240,
            ' 110).
            Dim diff = System.Drawing.Point.Subtract(System.Windows.Forms.Cursor.Position, New Size(dragCursor))
            Dim finish As Point = System.Drawing.Point.Add(dragForm, New Size(diff))
            ' Clamped so the whole form stays within the virtual screen bounds: an 809-pixel-wide
            ' form on a 1920-pixel-wide screen starting at X = 0 stops at X = 1111.
            If finish.X < screenBounds.Left Then finish.X = screenBounds.Left
            If finish.Y < screenBounds.Top Then finish.Y = screenBounds.Top
            ' The right and bottom clamps run after the left and top ones, so a form larger than
            ' the virtual screen ends up aligned to the right or bottom edge with its left or top
            ' part outside.
            If finish.X + Me.Width > screenBounds.Left + screenWidth Then finish.X = screenBounds.Left + screenWidth - Me.Width
            If finish.Y + Me.Height > screenBounds.Top + screenHeight Then finish.Y = screenBounds.Top + screenHeight - Me.Height
            Me.Location = finish
        End If
    End Sub

    ''' <summary>
    ''' Any mouse button starts a drag, because e.Button is not checked. Recording both the cursor
    ''' and the form position fixes the pair that MouseMove offsets from.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = System.Windows.Forms.Cursor.Position
        dragForm = Me.Location
    End Sub
    ''' <summary>
    ''' Only minimizes; no setting is copied or saved.
    ''' </summary>
    Private Sub btnThuNho_Click(sender As System.Object, e As System.EventArgs) Handles btnThuNho.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' Saves like butOK, with the same global assignments and Save_Config_Info call, but does not
    ''' write the ghi_chu_the_dai_dam registry value.
    ''' </summary>
    Private Sub btnDong_Click(sender As System.Object, e As System.EventArgs) Handles btnDong.Click
        SYS_Bar_Lov_Top = txtLov_top.Text
        SYS_Bar_Lov_Bottom = txtLov_Bottom.Text
        SYS_Bar_Loc_Top = txtLoc_top.Text
        SYS_Bar_Loc_Bottom = txtLoc_bottom.Text
        SYS_Bar_Lod_Top = txtLod_top.Text
        SYS_Bar_Lod_Bottom = txtLod_bottom.Text
        SYS_Bar_Lo_Add = txtLo_Add.Text
        If chkCachTinhNeo.Checked = True Then
            SYS_CACH_TINH_NEO = 1
        Else
            SYS_CACH_TINH_NEO = 2
        End If
        SYS_CONKE_Fi = txtTypical_Conke_Fi.Text
        SYS_CONKE_A1 = txtTypical_Conke_A.Text
        SYS_Bar_Typical_Top_Fi = txtTypical_Bar_Top_Fi.Text
        SYS_Bar_Typical_Top_Len = txtTypical_Bar_Top_Len.Text
        SYS_Bar_Typical_Mid_Fi = txtTypical_Bar_Mid_Fi.Text
        SYS_Bar_Typical_Mid_A = txtTypical_Bar_Mid_A.Text
        SYS_Bar_Typical_Mid_Len = txtTypical_Bar_Mid_Len.Text
        SYS_Bar_Typical_Mid_Stirrup_Fi = txtTypical_Bar_Mid_Stirrup_Fi.Text
        SYS_Bar_Typical_Mid_Stirrup_A = txtTypical_Bar_Mid_Stirrup_A.Text
        SYS_STIRRUP_SUB_Fi = txtTypical_STI_Sub_Fi.Text
        SYS_STIRRUP_SUB_A = txtTypical_STI_Sub_A.Text
        SYS_Bar_Div_Bottom = txtTypical_Bar_Bottom_Div.Text
        SYS_Bar_Div_Top_1 = txtTypical_Bar_Div_Top_1.Text
        SYS_Bar_Div_Top_2 = txtTypical_Bar_Div_Top_2.Text
        SYS_Bar_Div_Top_3 = txtTypical_Bar_Div_Top_3.Text
        SYS_Hoop_Lenght_Min = txtTypical_HoopL.Text
        SYS_TK_Chieu_dai_noi_chong = txtTK_Chieu_dai_noi_chong.Text
        SYS_TK_Tru_BT_San = chkTK_Tru_BT_San.Checked
        SYS_Draw_Scale = txtMISC_Draw_Scale.Text
        SYS_MISC_ASymbol = txtMISC_ASymbol.Text
        SYS_Bar_Ao = txtMISC_Ao.Text
        Call Save_Config_Info()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Passes the value of link_WB to Process.Start; the other three picture boxes do the same with
    ''' link_FB, link_ZL and link_YTB.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        Process.Start(link_WB)
    End Sub
    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub
    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub
    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub
    ''' <summary>
    ''' Stores the size, then grows each side by a tenth, rounded by CInt. A 40 by 40 box becomes 44
    ''' by 44, and a width of 45 adds 4, because 4.5 rounds to the even 4.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub
    ''' <summary>
    ''' Restores the size saved by the matching MouseEnter, undoing the growth exactly whatever the
    ''' rounding was.
    ''' </summary>
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1))
    End Sub
    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub
    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1))
    End Sub
    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub
    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1))
    End Sub
    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

End Class

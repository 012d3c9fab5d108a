' Keeps the dialog's preview pictures and input fields in step with its checkboxes and options,
' and starts the drawing. Any change to Check_thep3, Check_thep4, Hai_ben_san, Mot_ben_san or
' Khong_san runs Picture_Show. It recounts the checked boxes through check123 and lets Neu_1,
' Neu_2 and Neu_3 pick the one matching picture. It then shows, hides, clears or fills the related
' fields. Check_thep6 has its own handler that sets its fields and recounts without passing
' through Picture_Show. The AutoCAD command VCD_SXCAD1 opens a fresh dialog, and btnVe_Click runs
' the drawing steps only after a True result from Kiem_Tra_Ban_Quyen99.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Partial Public Class Main_Dam_Mat_Cat
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Acts only when Hai_ben_san is checked. Its four branches cover every combination of
    ''' Check_thep3 and Check_thep4, so exactly one of the twelve pictures ends up visible and all
    ''' others are hidden, including those of Neu_2 and Neu_3. For example, Check_thep3 on and
    ''' Check_thep4 off shows pic13 alone. When Hai_ben_san is clear nothing is touched, leaving the
    ''' choice to Neu_2 or Neu_3.
    ''' </summary>
    Sub Neu_1() ' Hình số 1
        If Hai_ben_san.Checked = True And Check_thep3.Checked = True And Check_thep4.Checked = True Then
            pic134.Visible = True
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = False
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = False
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = False
        ElseIf Hai_ben_san.Checked = True And Check_thep3.Checked = False And Check_thep4.Checked = False Then

            pic134.Visible = False
            Pic1.Visible = True
            pic13.Visible = False
            Pic14.Visible = False
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = False
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = False

        ElseIf Hai_ben_san.Checked = True And Check_thep3.Checked = True And Check_thep4.Checked = False Then
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = True
            Pic14.Visible = False
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = False
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = False

        ElseIf Hai_ben_san.Checked = True And Check_thep3.Checked = False And Check_thep4.Checked = True Then
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = True
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = False
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Follows the same pattern as Neu_1 for Mot_ben_san, choosing among Pic234, Pic2, Pic23 and
    ''' Pic24. For instance, both boxes clear shows Pic2 only, with the other eleven hidden.
    ''' </summary>
    Sub Neu_2() 'Hinh so 2
        If Mot_ben_san.Checked = True And Check_thep3.Checked = True And Check_thep4.Checked = True Then
            Pic234.Visible = True
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = False
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = False
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = False
        ElseIf Mot_ben_san.Checked = True And Check_thep3.Checked = False And Check_thep4.Checked = False Then
            Pic234.Visible = False
            Pic2.Visible = True
            Pic23.Visible = False
            Pic24.Visible = False
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = False
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = False

        ElseIf Mot_ben_san.Checked = True And Check_thep3.Checked = True And Check_thep4.Checked = False Then
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = True
            Pic24.Visible = False
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = False
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = False

        ElseIf Mot_ben_san.Checked = True And Check_thep3.Checked = False And Check_thep4.Checked = True Then
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = True
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = False
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Follows the same pattern for Khong_san with Pic334, Pic3, Pic33 and Pic34. If none of the
    ''' three options is checked, none of the Neu subs changes anything, so the previously shown
    ''' picture stays.
    ''' </summary>
    Sub Neu_3() 'Hinh so 3
        If Khong_san.Checked = True And Check_thep3.Checked = True And Check_thep4.Checked = True Then
            Pic334.Visible = True
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = False
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = False
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = False
        ElseIf Khong_san.Checked = True And Check_thep3.Checked = False And Check_thep4.Checked = False Then
            Pic334.Visible = False
            Pic3.Visible = True
            Pic33.Visible = False
            Pic34.Visible = False
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = False
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = False

        ElseIf Khong_san.Checked = True And Check_thep3.Checked = True And Check_thep4.Checked = False Then
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = True
            Pic34.Visible = False
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = False
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = False

        ElseIf Khong_san.Checked = True And Check_thep3.Checked = False And Check_thep4.Checked = True Then
            Pic334.Visible = False
            Pic3.Visible = False
            Pic33.Visible = False
            Pic34.Visible = True
            Pic234.Visible = False
            Pic2.Visible = False
            Pic23.Visible = False
            Pic24.Visible = False
            pic134.Visible = False
            Pic1.Visible = False
            pic13.Visible = False
            Pic14.Visible = False

        End If
    End Sub
    ''' <summary>
    ''' Checking always fills fa6, fa66, fa7 and fa77 with fixed starting values and overwrites
    ''' anything typed. This differs from fa3 and fa4, whose defaults only fill empty boxes.
    ''' Clearing empties them. The integers reach Text through implicit conversion, so fa66 shows 16
    ''' as text.
    ''' </summary>
    Private Sub Check_thep6_CheckedChanged(sender As Object, e As EventArgs) Handles Check_thep6.CheckedChanged
        If Check_thep6.Checked = False Then
            la66.Visible = False
            fa6.Visible = False
            fa66.Visible = False
            la7.Visible = False
            la77.Visible = False
            fa7.Visible = False
            fa77.Visible = False
            la777.Visible = False
            fa6.Text = ""
            fa66.Text = ""
            fa7.Text = ""
            fa77.Text = ""
        ElseIf Check_thep6.Checked = True Then
            la66.Visible = True
            fa6.Visible = True
            fa66.Visible = True
            la7.Visible = True
            la77.Visible = True
            fa7.Visible = True
            fa77.Visible = True
            la777.Visible = True
            fa6.Text = 2
            fa66.Text = 16
            fa7.Text = 6
            fa77.Text = 400
        End If
        ' Recounts here because Check_thep6 has no handler that calls Picture_Show, so tongcheck
        ' would otherwise keep the old count.
        check123()
    End Sub

    ''' <summary>
    ''' Counts how many of Check_thep3, Check_thep4 and Check_thep6 are checked and writes the count
    ''' to tongcheck. For example, 3 and 6 checked with 4 clear gives 1 + 0 + 1 = 2, shown as 2.
    ''' Both Picture_Show and the Check_thep6 handler call this, so the count follows every change
    ''' of the three boxes.
    ''' </summary>
    Public Sub check123()
        Dim C3 As Decimal
        Dim C4 As Decimal
        Dim C6 As Decimal

        If Check_thep3.Checked = False Then
            C3 = 0
        ElseIf Check_thep3.Checked = True Then
            C3 = 1
        End If

        If Check_thep4.Checked = False Then
            C4 = 0
        ElseIf Check_thep4.Checked = True Then
            C4 = 1
        End If

        If Check_thep6.Checked = False Then
            C6 = 0
        ElseIf Check_thep6.Checked = True Then
            C6 = 1
        End If
        Dim Tong_gia_tri_CheckBox As Decimal
        Tong_gia_tri_CheckBox = C3 + C4 + C6
        tongcheck.Text = Tong_gia_tri_CheckBox
    End Sub

    ''' <summary>
    ''' check123 runs first, then the three Neu subs. Each Neu sub acts only for its own option, so
    ''' the picture shown comes from whichever option is currently checked. The rest of the sub sets
    ''' field visibility and contents from the current checked states alone, so running it
    ''' repeatedly gives the same result.
    ''' </summary>
    Public Sub Picture_Show()
        check123()
        Neu_1()
        Neu_2()
        Neu_3()
        'check_thep3
        If Check_thep3.Checked = False Then
            ' Clearing the text when unchecked means the next check starts again from the
            ' defaults, because the defaults only fill empty boxes.
            fa3.Text = ""
            fa33.Text = ""
            la33.Visible = False
            fa3.Visible = False
            fa33.Visible = False
        ElseIf Check_thep3.Checked = True Then
            la33.Visible = True
            fa3.Visible = True
            fa33.Visible = True
            ' This block runs on every change of either layer checkbox or any slab radio button.
            ' The defaults 2 and 18 are filled in only where a box is empty, so values the user
            ' typed into fa3 or fa33 are kept. The same holds for fa4 and fa44 below.
            If fa3.Text = "" Then fa3.Text = 2
            If fa33.Text = "" Then fa33.Text = 18
        End If
        'check_thep4
        If Check_thep4.Checked = False Then
            La44.Visible = False
            fa4.Visible = False
            fa44.Visible = False
            ' As with fa3 and fa33, emptying these boxes on uncheck lets the defaults 2 and 18
            ' come back when Check_thep4 is checked again.
            fa4.Text = ""
            fa44.Text = ""
        ElseIf Check_thep4.Checked = True Then
            La44.Visible = True
            fa4.Visible = True
            fa44.Visible = True
            If fa4.Text = "" Then fa4.Text = 2
            If fa44.Text = "" Then fa44.Text = 18
        End If
        'check_thep6
        If Check_thep6.Checked = False Then
            ' Clearing matches the Check_thep6 handler. When checked, however, this block only
            ' shows the controls and leaves whatever fa6, fa66, fa7 and fa77 already hold.
            la66.Visible = False
            fa6.Visible = False
            fa66.Visible = False
            la7.Visible = False
            la77.Visible = False
            fa7.Visible = False
            fa77.Visible = False
            la777.Visible = False
            fa6.Text = ""
            fa66.Text = ""
            fa7.Text = ""
            fa77.Text = ""
        ElseIf Check_thep6.Checked = True Then
            la66.Visible = True
            fa6.Visible = True
            fa66.Visible = True
            la7.Visible = True
            la77.Visible = True
            fa7.Visible = True
            fa77.Visible = True
            la777.Visible = True
        End If
        'THONG SO DAM
        If Hai_ben_san.Checked = True Then
            Lah2.Visible = True
            Lah22.Visible = True
            H2_Dam.Visible = True
            Lah1.Visible = True
            Lah11.Visible = True
            H1_Dam.Visible = True
            Lahs.Visible = True
            Lahss.Visible = True
            Hs_Dam.Visible = True
        ElseIf Mot_ben_san.Checked = True Then
            Lah2.Visible = False
            Lah22.Visible = False
            H2_Dam.Visible = False
            Lah1.Visible = True
            Lah11.Visible = True
            H1_Dam.Visible = True
            Lahs.Visible = True
            Lahss.Visible = True
            Hs_Dam.Visible = True
        ElseIf Khong_san.Checked = True Then
            Lah2.Visible = False
            Lah22.Visible = False
            H2_Dam.Visible = False
            Lah1.Visible = False
            Lah11.Visible = False
            H1_Dam.Visible = False
            Lahs.Visible = False
            Lahss.Visible = False
            Hs_Dam.Visible = False
        Else
            Lah2.Visible = True
            Lah22.Visible = True
            H2_Dam.Visible = True
            Lah1.Visible = True
            Lah11.Visible = True
            H1_Dam.Visible = True
            Lahs.Visible = True
            Lahss.Visible = True
            Hs_Dam.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Each of these five handlers rebuilds the whole preview. Any change, including an option
    ''' being cleared, runs Picture_Show, and since its result depends only on the current states,
    ''' an extra run changes nothing.
    ''' </summary>
    Private Sub Check_thep3_CheckedChanged(sender As Object, e As EventArgs) Handles Check_thep3.CheckedChanged
        Picture_Show()
    End Sub

    Private Sub Check_thep4_CheckedChanged(sender As Object, e As EventArgs) Handles Check_thep4.CheckedChanged
        Picture_Show()
    End Sub

    Private Sub Hai_ben_san_CheckedChanged(sender As Object, e As EventArgs) Handles Hai_ben_san.CheckedChanged
        Picture_Show()
    End Sub

    Private Sub Mot_ben_san_CheckedChanged(sender As Object, e As EventArgs) Handles Mot_ben_san.CheckedChanged
        Picture_Show()
    End Sub

    Private Sub Khong_san_CheckedChanged(sender As Object, e As EventArgs) Handles Khong_san.CheckedChanged
        Picture_Show()
    End Sub

    ''' <summary>
    ''' Registers the AutoCAD command VCD_SXCAD1. Each run builds a new form, so every field starts
    ''' from its designer value. ShowModalDialog blocks until that dialog closes.
    ''' </summary>
    <CommandMethod("VCD_SXCAD1")> _
    Public Sub VeThang()
        Dim giaodien As Main_Dam_Mat_Cat
        giaodien = New Main_Dam_Mat_Cat
        Application.ShowModalDialog(giaodien)
        ' The dialog is disposed once ShowModalDialog returns, whether it was closed by
        ' btnVe_Click or in some other way.
        giaodien.Dispose()
    End Sub

    ''' <summary>
    ''' Runs the drawing steps only when Kiem_Tra_Ban_Quyen99 on a new Active_main returns True.
    ''' Otherwise the form stays as it is.
    ''' </summary>
    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        Dim giaodien As New Active_main
        Dim Kiem_ban_quyen As Boolean = giaodien.Kiem_Tra_Ban_Quyen99
        If Kiem_ban_quyen = True Then
            ' The form is hidden before the drawing calls and closed after them. Closing returns
            ' control to the ShowModalDialog call that opened it, as in VeThang.
            Me.Hide()
            Khoi_Tao_sxcad()
            Create_Dim_Style_Sub()

            Ve_dam_mat_cat()

            ' The message goes to the editor of the document that is active at this point; vbLf
            ' starts it on a new line.
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
            SetLayerColor_SETUP()
            Me.Close()
        Else
            ' On a False result a second Active_main is shown modally, and this dialog stays open
            ' behind it, neither hidden nor closed, so the user can press btnVe again afterwards.
            Dim danh_cho_active_phan_mem As New Active_main
            Application.ShowModalDialog(danh_cho_active_phan_mem)
        End If

    End Sub
End Class

' Runs a modal dialog, opened by an AutoCAD command, that collects the dimensions of a rectangular
' cross-section and several bar groups, then draws the section, its labels, dimensions and a
' schedule into the active drawing. All checkbox and radio handlers go through Picture_Show, which
' shows one of twelve preview pictures and toggles the input boxes for each group. The draw button
' hides the form and runs Ve_dam_mat_cat, which reads every box with Val, asks for a base point,
' and draws everything relative to it. The schedule goes 2000 units to the right, and its height
' grows with the optional groups in use. The field currentFilePathNP is shared by Open, Save and
' Save As, so Save writes back to the file last opened or saved.
Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class Main_Dam_Mat_Cat
    ''' <summary>
    ''' Empty until a file is opened or saved, and while it is empty ts_Save_Click falls through to
    ''' the Save As dialog.
    ''' </summary>
    Private currentFilePathNP As String = String.Empty
    ''' <summary>
    ''' Saved settings are restored first, so Khoi_Tao_sxcad runs after the controls already hold
    ''' the restored values.
    ''' </summary>
    Private Sub Main_Dam_Mat_Cat_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RestoreFormSetting(Me)
        Khoi_Tao_sxcad()
    End Sub
    ''' <summary>
    ''' Saves under the key "dam_mat_cat" on every close, including the closes at the end of
    ''' btnVe_Click and Button7_Click.
    ''' </summary>
    Private Sub Main_Dam_Mat_Cat_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveFormSertting(Me, "dam_mat_cat")
    End Sub
    ''' <summary>
    ''' Hides all twelve previews so that ShowPics can turn on a single one afterwards.
    ''' </summary>
    Private Sub HideAllPics()
        Dim allPictureBoxes As PictureBox() = {pic134, Pic1, pic13, Pic14, Pic234, Pic2, Pic23, Pic24, Pic334, Pic3, Pic33, Pic34}
        For Each picBox As PictureBox In allPictureBoxes
            picBox.Visible = False
        Next

    End Sub
    Private Sub ShowPics()
        HideAllPics()

        ' The radios map to 1, 2 or 3, and a later check overwrites an earlier one. With no radio
        ' checked the value stays 0, no case below matches, and every picture stays hidden.
        Dim resOption As Integer = 0
        If Hai_ben_san.Checked Then
            resOption = 1
        End If
        If Mot_ben_san.Checked Then
            resOption = 2
        End If
        If Khong_san.Checked Then
            resOption = 3
        End If

        Dim hasThep3 As Boolean = Check_thep3.Checked
        Dim hasThep4 As Boolean = Check_thep4.Checked

        ' In each case the four If branches cover every combination of the two flags, so exactly
        ' one picture becomes visible; e.g. option 2 with only Check_thep4 checked shows Pic24.
        Select Case resOption
            Case 1
                If hasThep3 AndAlso hasThep4 Then
                    pic134.Visible = True
                ElseIf Not hasThep3 AndAlso Not hasThep4 Then
                    Pic1.Visible = True
                ElseIf hasThep3 AndAlso Not hasThep4 Then
                    pic13.Visible = True
                ElseIf Not hasThep3 AndAlso hasThep4 Then
                    Pic14.Visible = True

                End If
            Case 2
                If hasThep3 AndAlso hasThep4 Then
                    Pic234.Visible = True
                ElseIf Not hasThep3 AndAlso Not hasThep4 Then
                    Pic2.Visible = True
                ElseIf hasThep3 AndAlso Not hasThep4 Then
                    Pic23.Visible = True
                ElseIf Not hasThep3 AndAlso hasThep4 Then
                    Pic24.Visible = True

                End If
            Case 3
                If hasThep3 AndAlso hasThep4 Then
                    Pic334.Visible = True
                ElseIf Not hasThep3 AndAlso Not hasThep4 Then
                    Pic3.Visible = True
                ElseIf hasThep3 AndAlso Not hasThep4 Then
                    Pic33.Visible = True
                ElseIf Not hasThep3 AndAlso hasThep4 Then
                    Pic34.Visible = True

                End If
        End Select
    End Sub


    ''' <summary>
    ''' Unchecking clears the four fa6/fa7 boxes. Checking refills them with 2, 16, 6 and 400 every
    ''' time, overwriting anything typed earlier. Picture_Show repeats only the visibility and
    ''' clearing part, so these defaults come only from this handler.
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
    End Sub
    ''' <summary>
    ''' Shared by the thep3, thep4 and three radio handlers. It refreshes the preview first, then
    ''' syncs field visibility with the current options.
    ''' </summary>
    Sub Picture_Show()
        ShowPics()
        If Check_thep3.Checked = False Then
            fa3.Text = ""
            fa33.Text = ""
            la33.Visible = False
            fa3.Visible = False
            fa33.Visible = False
        ElseIf Check_thep3.Checked = True Then
            la33.Visible = True
            fa3.Visible = True
            fa33.Visible = True
            ' Defaults go only into empty boxes, so values typed before toggling another option
            ' survive. Unchecking clears the boxes, so re-checking brings back 2 and 18.
            If fa3.Text = "" Then fa3.Text = 2
            If fa33.Text = "" Then fa33.Text = 18
        End If

        If Check_thep4.Checked = False Then

            La44.Visible = False
            fa4.Visible = False
            fa44.Visible = False
            fa4.Text = ""
            fa44.Text = ""
        ElseIf Check_thep4.Checked = True Then

            La44.Visible = True
            fa4.Visible = True
            fa44.Visible = True
            If fa4.Text = "" Then fa4.Text = 2
            If fa44.Text = "" Then fa44.Text = 18

        End If
        ' Keeps the fa6/fa7 fields consistent with Check_thep6 on every option change, clearing
        ' their text whenever it is unchecked.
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
        End If

        ' Hai_ben_san shows all three height inputs, Mot_ben_san hides only the H2_Dam row, and
        ' Khong_san hides all three. With no radio checked everything is shown, matching the
        ' drawing code, which treats that state like Hai_ben_san.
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
    ''' Registers the command with AutoCAD. Each run shows a fresh dialog modally and disposes it
    ''' once it closes.
    ''' </summary>
    <CommandMethod("VCD_SXCAD1")>
    Public Sub VeDMCThang()
        Dim th As New Main_Dam_Mat_Cat()
        Application.ShowModalDialog(th)
        th.Dispose()
    End Sub
    Private Sub btnVe_Click(sender As Object, e As EventArgs) Handles btnVe.Click
        ' When Kiem_Tra_Ban_Quyen99 returns False, the Active_main dialog is shown instead and
        ' nothing is drawn.
        Dim active As New Active_main()
        If Not active.Kiem_Tra_Ban_Quyen99() Then
            Application.ShowModalDialog(active)
            Return
        End If
        ' The form is hidden so the point prompt in Ve_dam_mat_cat can be answered in the drawing.
        ' It is closed afterwards, which also runs the settings save in FormClosing.
        Me.Hide()
        Ve_dam_mat_cat()
        Dim ed1 As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed1.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")

        Me.Close()
    End Sub
    Public Sub Ve_dam_mat_cat()
        ' pt is the base point for every drawing call below, passed as the last two arguments. All
        ' coordinates are local, with the section's bottom-left corner at (0, 0), its width B
        ' along X and its height HN along Y.
        ChonDiemChen(Point3d.Origin, pt, New String() {"Chọn vị trí đặt mặt cắt dầm..."})
        ' Val reads the leading number of the text and returns 0 for blank or non-numeric input,
        ' so an empty box becomes zero instead of raising an error.
        Dim LN As Double = Val(L_Dam.Text)
        Dim HN As Double = Val(H_Dam.Text)
        Dim H1 As Double = Val(H1_Dam.Text)
        Dim HS As Double = Val(Hs_Dam.Text)
        Dim H2 As Double = Val(H2_Dam.Text)
        Dim B As Double = Val(B_Dam.Text)
        Dim B1 As Double = Val(B1_Dam.Text)
        Dim bbv As Double = Val(betongbaove_Dam.Text)
        Dim Ten_D As String = Ten_Dam.Text
        Dim SL_D As Double = Val(so_luong_dam.Text)
        ' thep tren
        Dim vFA1 As Double = Val(fa1.Text)
        Dim vFA2 As Double = Val(fa2.Text)
        Dim vFA3 As Double = Val(fa3.Text)
        Dim vFA4 As Double = Val(fa4.Text)
        Dim vFA5 As Double = Val(fa5.Text)
        Dim vFA11 As Double = Val(fa11.Text)
        Dim vFA22 As Double = Val(fa22.Text)
        Dim vFA33 As Double = Val(fa33.Text)
        Dim vFA44 As Double = Val(fa44.Text)
        Dim vFA55 As Double = Val(fa55.Text)
        Dim vFA555 As Double
        Dim FA555Val As Integer
        ' A fa555 value that is not a nonzero whole number (blank, text, or even "150.5") is
        ' replaced by fa55. The average (fa555 + fa55) / 2 used for the counts below then reduces
        ' to fa55; e.g. fa55 = 200 with fa555 blank gives 200.
        If Not Integer.TryParse(fa555.Text.Trim(), FA555Val) OrElse FA555Val = 0 Then
            fa555.Text = Val(fa55.Text)
        End If
        vFA555 = Val(fa555.Text)
        ' thépp phụ
        Dim vFA6 As Double = Val(fa6.Text)
        Dim vFA66 As Double = Val(fa66.Text)
        Dim vFA7 As Double = Val(fa7.Text)
        Dim vFA77 As Double = Val(fa77.Text)
        ' "%%c" is the AutoCAD text code for the diameter symbol; e.g. fa1 = 3 and fa11 = 16 give
        ' the label 3%%c16.
        Dim fa1_a As String = vFA1 & "%%c" & vFA11
        Dim fa2_a As String = vFA2 & "%%c" & vFA22
        Dim fa3_a As String = vFA3 & "%%c" & vFA33
        Dim fa4_a As String = vFA4 & "%%c" & vFA44
        ' Produces labels such as %%c8a200(100), with fa555 in parentheses after fa55; fa7_a below
        ' follows the same pattern without the parentheses.
        Dim fa5_a As String = "%%c" & vFA5 & "a" & vFA55 & "(" & vFA555 & ")"
        Dim fa6_a As String = vFA6 & "%%c" & vFA66
        Dim fa7_a As String = "%%c" & vFA7 & "a" & vFA77
        ' tính toáng
        Dim BT As Double
        Dim BV As Double
        ' BT and BV are how far the ledges on the left (at HN - H2) and right (at HN - H1) stick
        ' out. Mot_ben_san keeps only the right ledge and draws a plain left edge across the HS
        ' band. Khong_san draws plain edges on both sides. Otherwise both ledges are 50 wide and
        ' end in NetCatY marks.
        If Mot_ben_san.Checked = True Then
            BT = 0
            Addline1(0, HN - H2 - HS, 0, HN - H2, LA_BT(), pt.X, pt.Y)
            BV = 50
            NetCatY(B + BV, HN - H1 - HS, B + BV, HN - H1, LA_KHAC(), 10, pt.X, pt.Y)
        ElseIf Khong_san.Checked = True Then
            BT = 0
            BV = 0
            Addline1(0, HN - H2 - HS, 0, HN - H2, LA_BT(), pt.X, pt.Y)
            Addline1(B, HN - H1 - HS, B, HN - H1, LA_BT(), pt.X, pt.Y)
        Else
            BT = 50
            BV = 50
            NetCatY(-BT, HN - H2 - HS, -BT, HN - H2, LA_KHAC(), 10, pt.X, pt.Y)
            NetCatY(B + BV, HN - H1 - HS, B + BV, HN - H1, LA_KHAC(), 10, pt.X, pt.Y)
        End If
        ' Traces the outline counter-clockwise: bottom, right side, right ledge, top, left side,
        ' left ledge, then back to the origin. When BT or BV is 0 the ledge lines have zero
        ' length, and the plain edges drawn above close the HS gap.
        Addline1(0, 0, B, 0, LA_BT(), pt.X, pt.Y)
        Addline1(B, 0, B, HN - H1 - HS, LA_BT(), pt.X, pt.Y)
        Addline1(B, HN - H1 - HS, B + BV, HN - H1 - HS, LA_BT(), pt.X, pt.Y)
        Addline1(B + BV, HN - H1, B, HN - H1, LA_BT(), pt.X, pt.Y)
        Addline1(B, HN - H1, B, HN, LA_BT(), pt.X, pt.Y)
        Addline1(B, HN, 0, HN, LA_BT(), pt.X, pt.Y)
        Addline1(0, HN, 0, HN - H2, LA_BT(), pt.X, pt.Y)
        Addline1(0, HN - H2, -BT, HN - H2, LA_BT(), pt.X, pt.Y)
        Addline1(-BT, HN - H2 - HS, 0, HN - H2 - HS, LA_BT(), pt.X, pt.Y)
        Addline1(0, HN - H2 - HS, 0, 0, LA_BT(), pt.X, pt.Y)
        Dim lop1 As Double
        Dim lop2 As Double
        Dim lop3 As Double
        Dim lop4 As Double
        Dim lop5 As Double
        Dim lop6 As Double
        Dim x1 As Double
        Dim x2 As Double
        Dim x3 As Double
        Dim x4 As Double
        ' Numbers the enabled optional groups in order after lop1 = 3, with Check_thep6 taking two
        ' numbers (lop4, lop5). Each enabled group gets a schedule row offset from x1..x4,
        ' starting at 270 in steps of 90, and lop6 ends equal to the last number used. E.g. thep3
        ' off with thep4 and thep6 on gives lop3 = 4, lop4 = 5, lop5 = 6 and x2 = 270, x3 = 360,
        ' x4 = 450.
        If Check_thep3.Checked = True And Check_thep4.Checked = True And Check_thep6.Checked = True Then
            lop1 = 3
            lop2 = 4
            lop3 = 5
            lop4 = 6
            lop5 = 7
            lop6 = 7
            x1 = 270
            x2 = 360
            x3 = 450
            x4 = 540
        ElseIf Check_thep3.Checked = True And Check_thep4.Checked = True And Check_thep6.Checked = False Then
            lop1 = 3
            lop2 = 4
            lop3 = 5
            lop6 = 5
            x1 = 270
            x2 = 360
        ElseIf Check_thep3.Checked = True And Check_thep4.Checked = False And Check_thep6.Checked = True Then
            lop1 = 3
            lop2 = 4
            lop4 = 5
            lop5 = 6
            lop6 = 6
            x1 = 270
            x3 = 360
            x4 = 450
        ElseIf Check_thep3.Checked = True And Check_thep4.Checked = False And Check_thep6.Checked = False Then
            lop1 = 3
            lop2 = 4
            lop6 = 4
            x1 = 270
        ElseIf Check_thep3.Checked = False And Check_thep4.Checked = True And Check_thep6.Checked = True Then
            lop1 = 3
            lop3 = 4
            lop4 = 5
            lop5 = 6
            lop6 = 6
            x2 = 270
            x3 = 360
            x4 = 450
        ElseIf Check_thep3.Checked = False And Check_thep4.Checked = True And Check_thep6.Checked = False Then
            lop1 = 3
            lop3 = 4
            lop6 = 4
            x2 = 270
        ElseIf Check_thep3.Checked = False And Check_thep4.Checked = False And Check_thep6.Checked = True Then
            lop1 = 3
            lop4 = 4
            lop5 = 5
            lop6 = 5
            x3 = 270
            x4 = 360
        Else
            lop1 = 3
            lop6 = 3

        End If
        ' Length over the average of fa555 and fa55, rounded, plus one; Math.Round rounds exact
        ' halves to even. E.g. LN = 6000, fa55 = 200, fa555 = 100 give 6000 / 150 = 40, so n1 =
        ' 41.
        Dim n1 As Double = Math.Round(LN / ((vFA555 + vFA55) / 2), 0) + 1
        AddTH14(pt.X, pt.Y, 0, 0, B, HN, bbv, Ten_D, SL_D, lop1, vFA5, n1, "MIVELIA.MBD.TCT.MB")
        ' Bars sit BTHTH = 15 inside the bbv offset from each face, which is why the leader lines
        ' below start at bbv + 15 and B - bbv - 15.
        Dim BTHTH As Double = 15
        ' Spreads fa1 items across B - 2 * bbv with fa1 - 1 gaps; e.g. B = 300, bbv = 25, fa1 = 3
        ' give 250 / 2 = 125.
        Dim STH1 As Double = (B - 2 * bbv) / (vFA1 - 1)
        AddTH9MC_Ar(pt.X + BTHTH + bbv, pt.Y + HN - bbv - BTHTH, HN - 2 * bbv, LN - 2 * bbv, HN - 2 * bbv, B - 2 * (bbv + BTHTH), STH1, Ten_D, SL_D, "1", vFA11, 1, "MIVELIA.MBD.TCT.MC")
        Dim STH2 As Double = (B - 2 * bbv) / (vFA2 - 1)
        AddTH2MC_Ar(pt.X + BTHTH + bbv, pt.Y + bbv + BTHTH, LN - 2 * bbv, B - 2 * (bbv + BTHTH), STH2, Ten_D, SL_D, "2", vFA22, 1, "MIVELIA.MBD.TCT.MC")
        ' The extra groups sit 40 inside the first rows: fa3 below the top row and fa4 above the
        ' bottom row, numbered lop2 and lop3.
        If Check_thep3.Checked = True And Check_thep4.Checked = True Then
            Dim STH3 As Double = (B - 2 * bbv) / (vFA3 - 1)
            AddTH9MC_Ar(pt.X + BTHTH + bbv, pt.Y + HN - bbv - BTHTH - 40, HN - 2 * bbv, LN - 2 * bbv, HN - 2 * bbv, B - 2 * (bbv + BTHTH), STH3, Ten_D, SL_D, lop2, vFA33, 1, "MIVELIA.MBD.TCT.MC")

            Dim STH4 As Double = (B - 2 * bbv) / (vFA4 - 1)
            AddTH2MC_Ar(pt.X + BTHTH + bbv, pt.Y + bbv + BTHTH + 40, LN - 2 * bbv, B - 2 * (bbv + BTHTH), STH4, Ten_D, SL_D, lop3, vFA44, 1, "MIVELIA.MBD.TCT.MC")
        ElseIf Check_thep3.Checked = True And Check_thep4.Checked = False Then
            Dim STH3A As Double = (B - 2 * bbv) / (vFA3 - 1)
            AddTH9MC_Ar(pt.X + BTHTH + bbv, pt.Y + HN - bbv - BTHTH - 40, HN - 2 * bbv, LN - 2 * bbv, HN - 2 * bbv, B - 2 * (bbv + BTHTH), STH3A, Ten_D, SL_D, lop2, vFA33, 1, "MIVELIA.MBD.TCT.MC")

        ElseIf Check_thep3.Checked = False And Check_thep4.Checked = True Then
            Dim STH4A As Double = (B - 2 * bbv) / (vFA4 - 1)
            AddTH2MC_Ar(pt.X + BTHTH + bbv, pt.Y + bbv + BTHTH + 40, LN - 2 * bbv, B - 2 * (bbv + BTHTH), STH4A, Ten_D, SL_D, lop3, vFA44, 1, "MIVELIA.MBD.TCT.MC")
        Else

        End If

        ' The Check_thep6 group is drawn at mid-height HN / 2, with a crossing item over the width
        ' via AddTH3M. Its leader runs left to -500 and its mark shows both lop4 and lop5.
        If Check_thep6.Checked = True Then
            Dim STH7 As Double = (B - 2 * bbv) / (vFA6 - 1)
            AddTH2MC_Ar(pt.X + BTHTH + bbv, pt.Y + HN / 2, LN - 2 * bbv, B - 2 * (bbv + BTHTH), STH7, Ten_D, SL_D, lop4, vFA66, 1, "MIVELIA.MBD.TCT.MC")

            AddTH3M(pt.X, pt.Y, B, HN / 2, 0, HN / 2, B - 2 * bbv, bbv, "B", Ten_D, SL_D, lop5, vFA7, Math.Round(LN / vFA77, 0) + 1, "MIVELIA.MBD.TCT.MB")
            Addline1(bbv + 15, HN / 2, bbv + 15, HN / 2 + 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(B - bbv - 15, HN / 2, B - bbv - 15, HN / 2 + 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(B - bbv - 15, HN / 2 + 50, -500, HN / 2 + 50, LA_KHAC(), pt.X, pt.Y)
            Duong_Tron(-562.5, HN / 2 + 50, pt.X, pt.Y, caochu_MD, LA_KHAC())
            AddTextSXC(-601, HN / 2 + 50 - 31, lop4 & "," & lop5, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
            AddTextSXC(-485, HN / 2 + 50 + 15, fa6_a & "(" & fa7_a & ")", caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
        Else

        End If

        ' Leaders for groups 1 and 2 rise to HN + 100 or drop to -100, then run left to -250. Each
        ' circle is centred 62.5 past the line's end, with the number and label placed at fixed
        ' offsets from it.
        Addline1(bbv + 15, HN - bbv - 15, bbv + 15, HN + 100, LA_KHAC(), pt.X, pt.Y)
        Addline1(B - bbv - 15, HN - bbv - 15, B - bbv - 15, HN + 100, LA_KHAC(), pt.X, pt.Y)
        Addline1(B - bbv - 15, HN + 100, -250, HN + 100, LA_KHAC(), pt.X, pt.Y)
        Duong_Tron(-312.5, HN + 100, pt.X, pt.Y, caochu_MD, LA_KHAC())
        AddTextSXC(-331, HN + 100 - 31, "1", caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
        AddTextSXC(-235, HN + 100 + 15, fa1_a, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
        Addline1(bbv + 15, bbv + 15, bbv + 15, -100, LA_KHAC(), pt.X, pt.Y)
        Addline1(B - bbv - 15, bbv + 15, B - bbv - 15, -100, LA_KHAC(), pt.X, pt.Y)
        Addline1(B - bbv - 15, -100, -250, -100, LA_KHAC(), pt.X, pt.Y)
        Duong_Tron(-312.5, -100, pt.X, pt.Y, caochu_MD, LA_KHAC())
        AddTextSXC(-331, -131, "2", caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
        AddTextSXC(-235, -85, fa2_a, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)

        ' The lop1 leader runs right from the right face at height 90 to B + 400, with the fa5
        ' label just above the line.
        Addline1(B - bbv, 90, B + 400, 90, LA_KHAC(), pt.X, pt.Y)
        Duong_Tron(B + 400 + 62.5, 90, pt.X, pt.Y, caochu_MD, LA_KHAC())
        AddTextSXC(B + 400 + 39, 59, lop1, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
        AddTextSXC(B + 15, 105, fa5_a, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
        ' Uses the same conditions as the bar drawing above, so a label appears only for a group
        ' that was drawn. The fa3 leader goes right to B + 400 and the fa4 leader goes left to
        ' -250.
        If Check_thep3.Checked = True And Check_thep4.Checked = True Then
            Addline1(bbv + 15, HN - bbv - 55, bbv + 15, HN - bbv - 55 - 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(B - bbv - 15, HN - bbv - 55, B - bbv - 15, HN - bbv - 55 - 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(bbv + 15, HN - bbv - 55 - 50, B + 400, HN - bbv - 55 - 50, LA_KHAC(), pt.X, pt.Y)
            Duong_Tron(B + 400 + 62.5, HN - bbv - 55 - 50, pt.X, pt.Y, caochu_MD, LA_KHAC())
            AddTextSXC(B + 400 + 39, HN - bbv - 55 - 50 - 31, lop2, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
            AddTextSXC(B + 150, HN - bbv - 55 - 50 + 15, fa3_a, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
            Addline1(bbv + 15, bbv + 55, bbv + 15, bbv + 55 + 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(B - bbv - 15, bbv + 55, B - bbv - 15, bbv + 55 + 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(B - bbv - 15, bbv + 55 + 50, -250, bbv + 55 + 50, LA_KHAC(), pt.X, pt.Y)
            Duong_Tron(-312.5, bbv + 55 + 50, pt.X, pt.Y, caochu_MD, LA_KHAC())
            AddTextSXC(-331, bbv + 55 + 50 - 31, lop3, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
            AddTextSXC(-235, bbv + 55 + 50 + 15, fa4_a, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
        ElseIf Check_thep3.Checked = True And Check_thep4.Checked = False Then
            Addline1(bbv + 15, HN - bbv - 55, bbv + 15, HN - bbv - 55 - 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(B - bbv - 15, HN - bbv - 55, B - bbv - 15, HN - bbv - 55 - 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(bbv + 15, HN - bbv - 55 - 50, B + 400, HN - bbv - 55 - 50, LA_KHAC(), pt.X, pt.Y)
            Duong_Tron(B + 400 + 62.5, HN - bbv - 55 - 50, pt.X, pt.Y, caochu_MD, LA_KHAC())
            AddTextSXC(B + 400 + 39, HN - bbv - 55 - 50 - 31, lop2, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
            AddTextSXC(B + 150, HN - bbv - 55 - 50 + 15, fa3_a, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
        ElseIf Check_thep3.Checked = False And Check_thep4.Checked = True Then
            Addline1(bbv + 15, bbv + 55, bbv + 15, bbv + 55 + 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(B - bbv - 15, bbv + 55, B - bbv - 15, bbv + 55 + 50, LA_KHAC(), pt.X, pt.Y)
            Addline1(B - bbv - 15, bbv + 55 + 50, -250, bbv + 55 + 50, LA_KHAC(), pt.X, pt.Y)
            Duong_Tron(-312.5, bbv + 55 + 50, pt.X, pt.Y, caochu_MD, LA_KHAC())
            AddTextSXC(-331, bbv + 55 + 50 - 31, lop3, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)
            AddTextSXC(-235, bbv + 55 + 50 + 15, fa4_a, caochu_MD, LA_TEXT(), 0.7, 0, pt.X, pt.Y)

        Else

        End If

        ' Draws a vertical line at x = B1 from -250 to HN + 250. The B1 dimension is skipped when
        ' B1 is 0, since it would have zero length.
        Addline3(B1, -250, B1, HN + 250, LA_TRUC(), "ByLayer", 0.03, pt.X, pt.Y)
        If B1 = 0 Then
        Else
            Dim_X_Up(0, -300, CInt(B1), -300, 0, -250, 0, CInt(pt.X), CInt(pt.Y))
        End If

        ' CInt rounds the width and base point to whole numbers for Dim_X_Up, while Dim_Y_Left
        ' gets the Double values; the height dimension sits at B + 675.
        Dim_X_Up(0, -300, CInt(B), -300, 0, -350, 0, CInt(pt.X), CInt(pt.Y))
        Dim_Y_Left(B + 525 + 150, 0, B + 525 + 150, HN, B + 525 + 150, 0, 90, pt.X, pt.Y)

        ' "%%u" starts underlined text; e.g. Ten_D = D1, SL_D = 2, LN = 6000 give an underlined D1
        ' (SL: 2 L=6000) heading.
        AddTextSXC(-300, -500, "%%uDẦM " & Ten_D & " (SL: " & SL_D & " L=" & LN & ")", 70, LA_TEXT(), 0.7, 0, pt.X, pt.Y, False)
        ' The schedule is built 2000 to the right of the section at the same height, with
        ' dis15/dis16 as its base for every call that follows.
        Dim dis15 = pt.X + 2000
        Dim dis16 = pt.Y
        Insert_Block1(-150, 440, "TIEUDE.BTKD", dis15, dis16)

        ' LopD counts the optional numbers in use, and each one lowers the schedule bottom by 90;
        ' e.g. all three checkboxes give lop6 = 7, LopD = 4 and a bottom at -(180 + 360) = -540.
        Dim LopD As Double = lop6 - 3
        Addline1(-150, 90, -150, -(180 + LopD * 90), LA_BT(), dis15, dis16)
        Addline1(0, 90, 0, -(180 + LopD * 90), LA_BT(), dis15, dis16)
        Addline1(100, 90, 100, -(180 + LopD * 90), LA_BT(), dis15, dis16)
        Addline1(705, 90, 705, -(180 + LopD * 90), LA_BT(), dis15, dis16)

        Addline1(830, 90, 830, -(180 + LopD * 90), LA_BT(), dis15, dis16)
        Addline1(1050, 90, 1050, -(180 + LopD * 90), LA_BT(), dis15, dis16)

        Addline1(1175, 90, 1175, -(180 + LopD * 90), LA_BT(), dis15, dis16)
        Addline1(1300, 90, 1300, -(180 + LopD * 90), LA_BT(), dis15, dis16)

        Addline1(1520, 90, 1520, -(180 + LopD * 90), LA_BT(), dis15, dis16)
        Addline1(1740, 90, 1740, -(180 + LopD * 90), LA_BT(), dis15, dis16)
        AddTextSXC(-60, -140, Ten_D & " (SL: " & SL_D & ")", 25, LA_TEXT(), 0.7, 90, dis15, dis16, False)
        Dim col1 As Double
        ' Row separators go at 0, -90, and on down to -90 * (lop6 - 2). The full-width closing
        ' line at -90 * (lop6 - 1) then meets the column lines; with lop6 = 7 that is six
        ' separators and a bottom at -540.
        Dim row1 As Double = lop6 - 2
        For col1 = 0 To row1
            Addline1(0, -90 * col1, 100, -90 * col1, LA_BT(), dis15, dis16)
            Addline1(705, -90 * col1, 1740, -90 * col1, LA_BT(), dis15, dis16)
        Next col1
        Addline1(-150, -90 * (lop6 - 1), 1740, -90 * (lop6 - 1), LA_BT(), dis15, dis16)
        Dim Se_sat As Double = 0.0000061653755826699681

        ' Row for group 1 at the schedule's base height. Its length dtb2 is bd + 2 * hd; e.g. LN =
        ' 6000, HN = 500, bbv = 25 give 5950 + 2 * 450 = 6850.
        Dim bd = LN - 2 * bbv
        Dim hd = HN - 2 * bbv
        Dim lop4TH = vFA11
        Dim dtb2 = bd + hd * 2
        Dim sl3 = vFA1
        Dim sl31 = sl3 * SL_D
        Dim DA3 = dtb2 * sl31
        Dim sts As Double = Math.Round((DA3) * Se_sat * (lop4TH) ^ 2, 2)

        Add_TK_Type8_Ex_MD(dis15, dis16, 1, hd, bd, hd, lop4TH, sl3, SL_D)

        ' Group 2 goes one row down, at dis16 - 90, with length LN - 2 * bbv.
        Dim ld = LN - 2 * bbv
        Dim lop5TH = vFA22
        Dim dtb1 = ld
        Dim sl4 = vFA2
        Dim sl41 = sl4 * SL_D
        Dim DA4 = dtb1 * sl41
        Dim sts1 As Double = Math.Round((DA4) * Se_sat * (lop5TH) ^ 2, 2)

        Add_TK_Type1_Ex_MD(dis15, dis16 - 90, 2, dtb1, lop5TH, sl4, SL_D)

        Dim CD As Double
        ' CD depends only on fa5: 6 gives 50, 8 gives 60, 10 gives 80, and any other value gives
        ' 100.
        If vFA5 = 6 Then
            CD = 50
        ElseIf vFA5 = 8 Then
            CD = 60
        ElseIf vFA5 = 10 Then
            CD = 80
        Else
            CD = 100
        End If


        ' The inner perimeter plus 2 * CD; e.g. HN = 500, B = 300, bbv = 25, fa5 = 8 give 900 +
        ' 500 + 120 = 1520.
        Dim dtb_3A5 = (HN - 2 * bbv) * 2 + (B - 2 * bbv) * 2 + 2 * CD

        Dim hd3AH = (HN - 2 * bbv)
        Dim bd3AH = (B - 2 * bbv)
        Dim dd3AH = vFA5
        ' Same count as n1 in the drawing; this row goes in the third position, dis16 - 180, under
        ' number lop1.
        Dim sl3AH = Math.Round((LN / ((vFA555 + vFA55) / 2)), 0) + 1
        Dim sl3AH1 = sl3AH * SL_D

        Dim DA3AH = dtb_3A5 * sl3AH1
        Dim stt_3A5 As Double = Math.Round((DA3AH) * Se_sat * (dd3AH) ^ 2, 2)

        Add_TK_Type13_Ex_MD(dis15, dis16 - 180, lop1, bd3AH, hd3AH, CD, dd3AH, sl3AH, SL_D)


        ' Each optional row uses the offset picked for it in the lop/x table, so the rows stack
        ' without gaps for any checked combination.
        If Check_thep3.Checked = True Then
            Dim dtb3 = (HN - 2 * bbv)
            Dim dtb4 = (LN - 2 * bbv)
            Dim lop2TH = vFA33
            Dim dtb2_3 = dtb4 + dtb3 * 2
            Dim sl3_ = vFA3
            Dim sl3_1 = sl3_ * SL_D
            Dim DA3_ = dtb2_3 * sl3_1
            Dim sts_ As Double = Math.Round((DA3_) * Se_sat * (lop2TH) ^ 2, 2)
            Add_TK_Type8_Ex_MD(dis15, dis16 - x1, lop2, dtb3, dtb4, dtb3, lop2TH, sl3_, SL_D)
        End If
        If Check_thep4.Checked = True Then

            Dim ld4 = (LN - 2 * bbv)
            Dim hdTD As Double = vFA44
            Dim ldTD As Double = ld4
            Dim stl_ As Double = vFA4
            Dim sltd_ As Double = stl_ * SL_D
            Dim datd_ As Double = ldTD * sltd_
            Dim STTD_ As Double = Math.Round((datd_) * Se_sat * (hdTD) ^ 2, 2)
            Add_TK_Type1_Ex_MD(dis15, dis16 - x2, lop3, ldTD, hdTD, stl_, SL_D)

        End If
        If Check_thep6.Checked = True Then
            Dim lx = (LN - 2 * bbv)
            Dim hx = vFA66
            Dim stlx As Double = lx
            Dim hm = vFA6
            Dim slm As Double = hm * SL_D
            Dim dax As Double = stlx * slm
            Dim stx_ As Double = Math.Round((dax) * Se_sat * (hx) ^ 2, 2)
            Add_TK_Type1_Ex_MD(dis15, dis16 - x3, lop4, stlx, hx, hm, SL_D)

            Dim ho7 As Double = (B - 2 * bbv)
            Dim row7 = vFA7
            ' Length adds Moc(vFA7) at both ends of the inner width. The count is LN / fa77
            ' rounded plus one, as in the AddTH3M call; e.g. LN = 6000, fa77 = 400 give 15 + 1 =
            ' 16.
            Dim col7 As Double = ho7 + 2 * Moc(vFA7)
            Dim slong7 As Double = Math.Round(LN / vFA77, 0) + 1
            Dim sl7 As Double = slong7 * SL_D
            Dim da7 As Double = col7 * sl7
            Dim st7 As Double = Math.Round((da7) * Se_sat * (row7) ^ 2, 2)
            Add_TK_Type3_MCD(dis15, dis16 - x4, lop5, ho7, Moc(vFA7), row7, slong7, SL_D)
        End If

    End Sub
    ''' <summary>
    ''' The chosen path goes into currentFilePathNP so later Save calls write back to it, and the
    ''' title shows just the file name. Cancelling the dialog changes nothing.
    ''' </summary>
    Private Sub ts_Open_Click(sender As Object, e As EventArgs) Handles ts_Open.Click
        Dim ofd As New OpenFileDialog()
        ofd.Filter = "sxCAD files (*.sxc)|*.sxc"
        ofd.Title = "Open sxCAD file"
        ofd.DefaultExt = ".sxc"

        If ofd.ShowDialog() = DialogResult.OK Then

            currentFilePathNP = ofd.FileName
            OpenFormMBKC(Me, currentFilePathNP)

            Me.Text = "sxCAD - Mặt cắt dầm | www.cad-tools.example | www.altarix.com - " & Path.GetFileName(currentFilePathNP)
        End If
    End Sub
    Private Sub ts_SaveAs_Click(sender As Object, e As EventArgs) Handles ts_SaveAs.Click
        Dim sfd As New SaveFileDialog()
        sfd.Filter = "sxCAD files (*.sxc)|*.sxc"
        sfd.Title = "Save sxCAD file"
        sfd.DefaultExt = ".sxc"
        sfd.AddExtension = True

        If sfd.ShowDialog() = DialogResult.OK Then
            currentFilePathNP = sfd.FileName


            ' The file name without its extension is passed to SaveFormMBKC together with the full
            ' path.
            Dim defaultNoiDung = Path.GetFileNameWithoutExtension(currentFilePathNP)


            SaveFormMBKC(Me, defaultNoiDung, currentFilePathNP)

            Me.Text = "sxCAD - Mặt cắt dầm | www.cad-tools.example | www.altarix.com - " & Path.GetFileName(currentFilePathNP)
        End If
    End Sub


    Private Sub ts_Save_Click(sender As Object, e As EventArgs) Handles ts_Save.Click
        ' Without a known path, Save behaves exactly like Save As, including doing nothing if that
        ' dialog is cancelled.
        If String.IsNullOrEmpty(currentFilePathNP) Then
            ts_SaveAs_Click(sender, e)
        Else

            Dim defaultNoiDung = Path.GetFileNameWithoutExtension(currentFilePathNP)


            SaveFormMBKC(Me, defaultNoiDung, currentFilePathNP)

            Me.Text = "sxCAD - Mặt cắt dầm | www.cad-tools.example | www.altarix.com - " & Path.GetFileName(currentFilePathNP)
        End If
    End Sub

    ''' <summary>
    ''' The trailing space ends the command input. SendStringToExecute queues the string, so the
    ''' command runs once AutoCAD is idle, not inside this handler.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim doc1 As Document = Application.DocumentManager.MdiActiveDocument
        doc1.SendStringToExecute("XTK_SXCAD ", True, False, False)
        Dim ed1 As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed1.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")
        Me.Close()

    End Sub
    ''' <summary>
    ''' Each of these toolbar buttons opens its own link value through OpenBrowser.
    ''' </summary>
    Private Sub tsb_zalo_Click(sender As Object, e As EventArgs) Handles tsb_zalo.Click
        OpenBrowser(link_ZL)
    End Sub

    Private Sub tsb_facebook_Click(sender As Object, e As EventArgs) Handles tsb_facebook.Click
        OpenBrowser(link_FB)
    End Sub

    Private Sub tsb_youtube_Click(sender As Object, e As EventArgs) Handles tsb_youtube.Click
        OpenBrowser(link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As Object, e As EventArgs) Handles tsb_web.Click
        OpenBrowser(link_WB)
    End Sub
    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        ' Marks the link as visited before opening it, so its colour changes at once.
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_MCD)
    End Sub

    Private Sub btn_lay_KT_Click(sender As Object, e As EventArgs) Handles btn_lay_KT.Click
        Lay_2Diem_DaiXY()
    End Sub

    ''' <summary>
    ''' Hides the form so two points can be picked in the drawing. It writes the rounded distance
    ''' into L_Dam and shows the form again whether or not a prompt was cancelled.
    ''' </summary>
    Public Sub Lay_2Diem_DaiXY()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim userCs As Matrix3d = ed.CurrentUserCoordinateSystem

        Me.Hide()

        Dim prPt1 As PromptPointOptions = New PromptPointOptions(vbLf & "Chọn điểm thứ nhất:")
        Dim prPtres1 As PromptPointResult = ed.GetPoint(prPt1)
        If prPtres1.Status = PromptStatus.OK Then
            ' Both points are converted from the current UCS to world coordinates before being
            ' echoed. The second prompt draws a rubber band from the first point as picked.
            Dim Pt1 As Point3d = prPtres1.Value.TransformBy(userCs)
            ed.WriteMessage(vbLf & "P1=" + Pt1.ToString())

            Dim pPtOpts As New PromptPointOptions(vbLf & "Chọn điểm thứ hai:")
            pPtOpts.BasePoint = prPtres1.Value
            pPtOpts.UseBasePoint = True
            Dim pPtRes2 As PromptPointResult = ed.GetPoint(pPtOpts)
            If pPtRes2.Status = PromptStatus.OK Then
                Dim Pt2 As Point3d = pPtRes2.Value.TransformBy(userCs)
                ed.WriteMessage(vbLf & "P2=" + Pt2.ToString())

                Dim DaiXY As Double = Pt1.DistanceTo(Pt2)

                ' Rounds to whole units, e.g. points 5999.6 apart give "6000". If the second
                ' prompt is cancelled, L_Dam keeps its old value.
                L_Dam.Text = Math.Round(DaiXY, 0).ToString
            End If
        End If

        Me.Show()
    End Sub
End Class

' Event handlers for a wall-settings form that keep its inputs consistent and redraw a preview.
' Changes to the wall-type combo box or any option checkbox run Su_Kien_Form first, which shows or
' hides the matching text boxes and labels and fills in defaults or zeros. Then they run ve_hinh,
' which redraws the picture box. Text edits only redraw. Setting a text box's Text inside
' Su_Kien_Form raises its TextChanged handler, so ve_hinh also runs during those updates.
Imports Autodesk.AutoCAD.Runtime
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form


    Private Sub cob_LOAI_VACH_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cob_LOAI_VACH.SelectedIndexChanged
        Call Su_Kien_Form()
        Call ve_hinh()
    End Sub


    Private Sub chb_V_NAP_NGOAI_CheckedChanged(sender As Object, e As EventArgs) Handles chb_V_NAP_NGOAI.CheckedChanged
        Call Su_Kien_Form()
        Call ve_hinh()
    End Sub
    Private Sub chb_V_NAP_TRONG_CheckedChanged(sender As Object, e As EventArgs) Handles chb_V_NAP_TRONG.CheckedChanged
        Call Su_Kien_Form()
        Call ve_hinh()
    End Sub
    Private Sub chb_V_DAY_TRONG_CheckedChanged(sender As Object, e As EventArgs) Handles chb_V_DAY_TRONG.CheckedChanged
        Call Su_Kien_Form()
        Call ve_hinh()
    End Sub

    Private Sub chv_V_DAY_NGOAI_CheckedChanged(sender As Object, e As EventArgs) Handles chv_V_DAY_NGOAI.CheckedChanged
        Call Su_Kien_Form()
        Call ve_hinh()
    End Sub

    Private Sub chb_TAI_DAY_CheckedChanged(sender As Object, e As EventArgs) Handles chb_TAI_DAY.CheckedChanged
        Call Su_Kien_Form()
        Call ve_hinh()
    End Sub
    Private Sub txt_V_NAP_TRONG_TextChanged(sender As Object, e As EventArgs) Handles txt_V_NAP_TRONG.TextChanged
        Call ve_hinh()
    End Sub
    Private Sub txt_V_NAP_NGOAI_TextChanged(sender As Object, e As EventArgs) Handles txt_V_NAP_NGOAI.TextChanged
        Call ve_hinh()
    End Sub
    Private Sub txt_V_DAY_TRONG_TextChanged(sender As Object, e As EventArgs) Handles txt_V_DAY_TRONG.TextChanged
        Call ve_hinh()
    End Sub
    Private Sub txt_V_DAY_NGOAI_TextChanged(sender As Object, e As EventArgs) Handles txt_V_DAY_NGOAI.TextChanged
        Call ve_hinh()
    End Sub
    Private Sub txt_TAI_DAY_TextChanged(sender As Object, e As EventArgs) Handles txt_TAI_DAY.TextChanged
        Call ve_hinh()
    End Sub

    Private Sub txt_CDD_V_TextChanged(sender As Object, e As EventArgs) Handles txt_CDD_V.TextChanged
        Call ve_hinh()
    End Sub

    Private Sub txt_H_NAP_V_TextChanged(sender As Object, e As EventArgs) Handles txt_H_NAP_V.TextChanged
        Call ve_hinh()
    End Sub

    Private Sub txt_H_DAY_V_TextChanged(sender As Object, e As EventArgs) Handles txt_H_DAY_V.TextChanged
        Call ve_hinh()
    End Sub

    Private Sub txt_B_THANH_V_TextChanged(sender As Object, e As EventArgs) Handles txt_B_THANH_V.TextChanged
        Call ve_hinh()
    End Sub
    ''' <summary>
    ''' Sets visibility and values from the wall type first, then from each checkbox. Because the
    ''' checkbox blocks run last, they decide whether each text box is finally shown. For example,
    ''' with "Vách giữa" and chb_V_NAP_NGOAI unchecked, txt_V_NAP_NGOAI is first shown and set to
    ''' 200, then hidden and set to 0. Setting Checked to False on a box that was checked raises its
    ''' CheckedChanged handler, which calls this method again before the current call finishes.
    ''' </summary>
    Public Sub Su_Kien_Form()
        Try
            If cob_LOAI_VACH.Text = "Vách biên" Then
                chb_V_NAP_NGOAI.Checked = False
                chb_V_NAP_NGOAI.Visible = False
                txt_V_NAP_NGOAI.Visible = False
                Label21.Visible = False
                ' Assigning the integer 0 to Text stores the string "0".
                txt_V_NAP_NGOAI.Text = 0

                chb_TAI_DAY.Visible = True


                txt_V_NAP_NGOAI.Visible = False
                Label21.Visible = False
                txt_V_NAP_NGOAI.Text = 0

            ElseIf cob_LOAI_VACH.Text = "Vách giữa" Then
                ' Clearing chb_TAI_DAY here lets the chb_TAI_DAY block below hide txt_TAI_DAY and
                ' zero it.
                chb_TAI_DAY.Checked = False
                chb_V_NAP_NGOAI.Visible = True
                txt_V_NAP_NGOAI.Visible = True
                Label21.Visible = True
                ' Val gives 0 for empty or non-numeric text, so a blank or invalid box also gets
                ' the default of 200.
                If Val(txt_V_NAP_NGOAI.Text) = 0 Then txt_V_NAP_NGOAI.Text = 200
                chv_V_DAY_NGOAI.Visible = True
                txt_V_DAY_NGOAI.Visible = True
                Label16.Visible = True
                If Val(txt_V_DAY_NGOAI.Text) = 0 Then txt_V_DAY_NGOAI.Text = 200
                chb_TAI_DAY.Visible = False
                txt_TAI_DAY.Visible = False
                Label15.Visible = False
                txt_TAI_DAY.Text = 0

            End If
            ' Every option box follows the same pattern: checked shows the field and label, and
            ' replaces a zero value with a default. Unchecked hides them and forces the value to
            ' 0.
            If chb_V_NAP_TRONG.Checked = True Then
                txt_V_NAP_TRONG.Visible = True
                Label22.Visible = True
                If Val(txt_V_NAP_TRONG.Text) = 0 Then txt_V_NAP_TRONG.Text = 200
            Else
                txt_V_NAP_TRONG.Visible = False
                Label22.Visible = False
                txt_V_NAP_TRONG.Text = 0
            End If
            If chb_V_NAP_NGOAI.Checked = True Then
                txt_V_NAP_NGOAI.Visible = True
                Label21.Visible = True
                If Val(txt_V_NAP_NGOAI.Text) = 0 Then txt_V_NAP_NGOAI.Text = 200
            Else
                txt_V_NAP_NGOAI.Visible = False
                Label21.Visible = False
                txt_V_NAP_NGOAI.Text = 0
            End If
            If chb_V_DAY_TRONG.Checked = True Then
                txt_V_DAY_TRONG.Visible = True
                Label17.Visible = True
                If Val(txt_V_DAY_TRONG.Text) = 0 Then txt_V_DAY_TRONG.Text = 200
            Else
                txt_V_DAY_TRONG.Visible = False
                Label17.Visible = False
                txt_V_DAY_TRONG.Text = 0
            End If
            If chv_V_DAY_NGOAI.Checked = True Then
                txt_V_DAY_NGOAI.Visible = True
                Label16.Visible = True
                If Val(txt_V_DAY_NGOAI.Text) = 0 Then txt_V_DAY_NGOAI.Text = 200
            Else
                txt_V_DAY_NGOAI.Visible = False
                Label16.Visible = False
                txt_V_DAY_NGOAI.Text = 0
            End If
            If chb_TAI_DAY.Checked = True Then
                txt_TAI_DAY.Visible = True
                Label15.Visible = True
                ' The load field defaults to 300 rather than 200.
                If Val(txt_TAI_DAY.Text) = 0 Then txt_TAI_DAY.Text = 300
            Else
                txt_TAI_DAY.Visible = False
                Label15.Visible = False
                txt_TAI_DAY.Text = 0
            End If

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Builds the extra checkbox in code before restoring saved settings, then draws the first
    ''' preview.
    ''' </summary>
    Private Sub Vach_be_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Khởi tạo chb_THEP_VAT_GOC checkbox
        With chb_THEP_VAT_GOC
            .Name = "chb_THEP_VAT_GOC"
            .Text = "Thép vát góc"
            .Checked = True
            .ForeColor = Color.White
            .BackColor = Color.FromArgb(59, 68, 83)
            .AutoSize = True
            .Location = New Point(10, 140)
        End With

        ' Add event handler
        AddHandler chb_THEP_VAT_GOC.CheckedChanged, Sub(s, ev) ve_hinh()

        ' Add to GroupBox4 and adjust height
        GroupBox4.Controls.Add(chb_THEP_VAT_GOC)
        ' The new checkbox sits at y = 140, so the group box is made 170 tall to keep it inside
        ' the visible area.
        GroupBox4.Height = 170

        ' Runs before the first ve_hinh call so the initial preview uses the restored values.
        mdl_new_open_save.RestoreFormSetting(Me)

        Call ve_hinh()
        Call mdl_setup_sxcad.Khoi_Tao_sxcad()
    End Sub


    ''' <summary>
    ''' Every input handler ends up here. The drawing itself is done by newbitmap11 on Picture_2.
    ''' </summary>
    Sub ve_hinh()
        Try

            newbitmap11(Picture_2)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

            Exit Sub
        End Try
    End Sub
End Class

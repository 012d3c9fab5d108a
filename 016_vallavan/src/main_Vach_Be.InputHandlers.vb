' Keeps the form's inputs and its picture in step. Each combo or checkbox change first runs
' Su_Kien_Form, which shows, hides and resets the dependent text boxes and labels, and then calls
' ve_hinh; an edit to a text box only calls ve_hinh. Su_Kien_Form writes to those text boxes and
' can clear checkboxes, so its assignments raise further TextChanged and CheckedChanged events,
' and ve_hinh can run many times for one user action. On load, saved settings are restored, an
' extra checkbox is built and wired in code, the first drawing is made, and Khoi_Tao_vallavan runs
' last.
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    Private Sub cob_LOAI_VACH_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cob_LOAI_VACH.SelectedIndexChanged
        Su_Kien_Form()
        ve_hinh()
    End Sub

    Private Sub chb_V_NAP_NGOAI_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chb_V_NAP_NGOAI.CheckedChanged
        Su_Kien_Form()
        ve_hinh()
    End Sub
    Private Sub chb_V_NAP_TRONG_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chb_V_NAP_TRONG.CheckedChanged
        Su_Kien_Form()
        ve_hinh()
    End Sub

    Private Sub chb_V_DAY_TRONG_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chb_V_DAY_TRONG.CheckedChanged
        Su_Kien_Form()
        ve_hinh()
    End Sub
    Private Sub chv_V_DAY_NGOAI_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chv_V_DAY_NGOAI.CheckedChanged
        Su_Kien_Form()
        ve_hinh()
    End Sub
    Private Sub chb_TAI_DAY_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chb_TAI_DAY.CheckedChanged
        Su_Kien_Form()
        ve_hinh()
    End Sub
    ''' <summary>
    ''' Text box handlers only redraw and never touch visibility, so typing cannot loop back into
    ''' Su_Kien_Form.
    ''' </summary>
    Private Sub txt_V_NAP_TRONG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_V_NAP_TRONG.TextChanged
        ve_hinh()
    End Sub
    Private Sub txt_V_NAP_NGOAI_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_V_NAP_NGOAI.TextChanged
        ve_hinh()
    End Sub
    Private Sub txt_V_DAY_TRONG_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_V_DAY_TRONG.TextChanged
        ve_hinh()
    End Sub
    Private Sub txt_V_DAY_NGOAI_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_V_DAY_NGOAI.TextChanged
        ve_hinh()
    End Sub
    Private Sub txt_TAI_DAY_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_TAI_DAY.TextChanged
        ve_hinh()
    End Sub
    Private Sub txt_CDD_V_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CDD_V.TextChanged
        ve_hinh()
    End Sub
    Private Sub txt_H_NAP_V_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_H_NAP_V.TextChanged
        ve_hinh()
    End Sub
    Private Sub txt_H_DAY_V_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_H_DAY_V.TextChanged
        ve_hinh()
    End Sub
    Private Sub txt_B_THANH_V_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_B_THANH_V.TextChanged
        ve_hinh()
    End Sub
    Public Sub Su_Kien_Form()
        ' Only AutoCAD runtime exceptions are swallowed here; any other exception propagates out
        ' through the calling event handler.
        Try
            ' The comparison is exact, so any other combo text skips both branches and leaves only
            ' the checkbox blocks below to decide visibility.
            If cob_LOAI_VACH.Text = "Vách biên" Then
                ' Clearing a box that was checked raises its CheckedChanged event, which re-enters
                ' Su_Kien_Form and ve_hinh before this call finishes.
                chb_V_NAP_NGOAI.Checked = False
                chb_V_NAP_NGOAI.Visible = False
                txt_V_NAP_NGOAI.Visible = False
                Label21.Visible = False
                ' The integer is converted to the string "0"; each such assignment raises
                ' TextChanged and therefore a redraw.
                txt_V_NAP_NGOAI.Text = 0
                chb_TAI_DAY.Visible = True
                txt_V_NAP_NGOAI.Visible = False
                Label21.Visible = False
                txt_V_NAP_NGOAI.Text = 0
            ElseIf cob_LOAI_VACH.Text = "Vách giữa" Then
                chb_TAI_DAY.Checked = False
                chb_V_NAP_NGOAI.Visible = True
                txt_V_NAP_NGOAI.Visible = True
                Label21.Visible = True
                ' These defaults do not last, because the checkbox blocks below run afterwards.
                ' For example, choosing Vách giữa with chb_V_NAP_NGOAI unchecked ends with
                ' txt_V_NAP_NGOAI hidden and set to 0; the same applies to txt_V_DAY_NGOAI.
                txt_V_NAP_NGOAI.Text = 200
                chv_V_DAY_NGOAI.Visible = True
                txt_V_DAY_NGOAI.Visible = True
                Label16.Visible = True
                txt_V_DAY_NGOAI.Text = 200
                chb_TAI_DAY.Visible = False
                txt_TAI_DAY.Visible = False
                Label15.Visible = False
                txt_TAI_DAY.Text = 0
            End If
            ' Each of these blocks decides the final state of its own field: checked shows it with
            ' a default of 200, unchecked hides it and writes 0. Only chb_TAI_DAY's visibility is
            ' left to the type branch above.
            If chb_V_NAP_TRONG.Checked = True Then
                txt_V_NAP_TRONG.Visible = True
                Label22.Visible = True
                txt_V_NAP_TRONG.Text = 200
            Else
                txt_V_NAP_TRONG.Visible = False
                Label22.Visible = False
                txt_V_NAP_TRONG.Text = 0
            End If
            If chb_V_NAP_NGOAI.Checked = True Then
                txt_V_NAP_NGOAI.Visible = True
                Label21.Visible = True
                txt_V_NAP_NGOAI.Text = 200
            Else
                txt_V_NAP_NGOAI.Visible = False
                Label21.Visible = False
                txt_V_NAP_NGOAI.Text = 0
            End If
            If chb_V_DAY_TRONG.Checked = True Then
                txt_V_DAY_TRONG.Visible = True
                Label17.Visible = True
                txt_V_DAY_TRONG.Text = 200
            Else
                txt_V_DAY_TRONG.Visible = False
                Label17.Visible = False
                txt_V_DAY_TRONG.Text = 0
            End If
            If chv_V_DAY_NGOAI.Checked = True Then
                txt_V_DAY_NGOAI.Visible = True
                Label16.Visible = True
                txt_V_DAY_NGOAI.Text = 200
            Else
                txt_V_DAY_NGOAI.Visible = False
                Label16.Visible = False
                txt_V_DAY_NGOAI.Text = 0
            End If
            If chb_TAI_DAY.Checked = True Then
                txt_TAI_DAY.Visible = True
                Label15.Visible = True
                ' The load depth gets a default of 300, unlike the 200 used for the other fields.
                txt_TAI_DAY.Text = 300
            Else
                txt_TAI_DAY.Visible = False
                Label15.Visible = False
                txt_TAI_DAY.Text = 0
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    Private Sub Vach_be_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        mdl_new_open_save.RestoreFormSetting(Me)

        ' Checked is set before AddHandler, so this starting value does not trigger a draw.
        With chb_THEP_VAT_GOC
            .Text = "Thép vát góc"
            .Checked = True
            .ForeColor = Color.White
            .BackColor = Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(68, Byte), Integer), CType(CType(83, Byte), Integer))
            .AutoSize = True
            .Location = New System.Drawing.Point(10, 140)
        End With
        AddHandler chb_THEP_VAT_GOC.CheckedChanged, Sub(s, ev) ve_hinh()
        ' The checkbox is added to GroupBox4 here at (10, 140), and the group's height is set to
        ' 170 so it has room.
        GroupBox4.Controls.Add(chb_THEP_VAT_GOC)
        GroupBox4.Height = 170
        ' The first draw happens before Khoi_Tao_vallavan runs.
        ve_hinh()
        mdl_setup_vallavan.Khoi_Tao_vallavan()
    End Sub
    Public Sub ve_hinh()
        ' This uses the same narrow catch as Su_Kien_Form, so only AutoCAD runtime exceptions from
        ' newbitmap11 are ignored.
        Try
            newbitmap11(Picture_2)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
End Class

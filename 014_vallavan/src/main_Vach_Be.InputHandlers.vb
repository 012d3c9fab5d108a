' Keeps the wall form's optional input boxes and its preview picture in step with the user's
' choices. Changing the wall type in the combo box runs Su_Kien_Form, which shows, hides and
' resets the dependent text boxes and labels, and then runs ve_hinh to redraw the preview. The
' checkbox handlers follow the same order, while the text-box handlers only redraw. Su_Kien_Form
' has to run before ve_hinh so the picture is drawn from the values just reset. On load, the saved
' settings are restored before the first drawing.
Partial Public Class main_Vach_Be
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Visibility and default values are settled first so the redraw that follows uses them.
    ''' </summary>
    Private Sub cob_LOAI_VACH_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cob_LOAI_VACH.SelectedIndexChanged
        Su_Kien_Form()
        ve_hinh()
    End Sub
    Private Sub chb_V_NAP_NGOAI_CheckedChanged(sender As System.Object, e As System.EventArgs)
        Su_Kien_Form()
        ve_hinh()
    End Sub
    Private Sub chb_V_NAP_TRONG_CheckedChanged(sender As System.Object, e As System.EventArgs)
        Su_Kien_Form()
        ve_hinh()
    End Sub
    Private Sub chb_V_DAY_TRONG_CheckedChanged(sender As System.Object, e As System.EventArgs)
        Su_Kien_Form()
        ve_hinh()
    End Sub
    Private Sub chv_V_DAY_NGOAI_CheckedChanged(sender As System.Object, e As System.EventArgs)
        Su_Kien_Form()
        ve_hinh()
    End Sub
    Private Sub chb_TAI_DAY_CheckedChanged(sender As System.Object, e As System.EventArgs)
        Su_Kien_Form()
        ve_hinh()
    End Sub

    ''' <summary>
    ''' Typing only redraws and never calls Su_Kien_Form, so an edit here leaves the other fields'
    ''' values and visibility alone.
    ''' </summary>
    Private Sub txt_V_NAP_TRONG_TextChanged(sender As System.Object, e As System.EventArgs)
        ve_hinh()
    End Sub

    Private Sub txt_V_NAP_NGOAI_TextChanged(sender As System.Object, e As System.EventArgs)
        ve_hinh()
    End Sub

    Private Sub txt_V_DAY_TRONG_TextChanged(sender As System.Object, e As System.EventArgs)
        ve_hinh()
    End Sub

    Private Sub txt_V_DAY_NGOAI_TextChanged(sender As System.Object, e As System.EventArgs)
        ve_hinh()
    End Sub

    Private Sub txt_TAI_DAY_TextChanged(sender As System.Object, e As System.EventArgs)
        ve_hinh()
    End Sub


    Private Sub txt_CDD_V_TextChanged(sender As System.Object, e As System.EventArgs)
        ve_hinh()
    End Sub

    Private Sub txt_H_NAP_V_TextChanged(sender As System.Object, e As System.EventArgs)
        ve_hinh()
    End Sub

    Private Sub txt_H_DAY_V_TextChanged(sender As System.Object, e As System.EventArgs)
        ve_hinh()
    End Sub

    Private Sub txt_B_THANH_V_TextChanged(sender As System.Object, e As System.EventArgs)
        ve_hinh()
    End Sub

    ''' <summary>
    ''' The wall-type branch runs first, then each checkbox block overwrites its own box. A checked
    ''' box therefore always gets its default back (200, or 300 for TAI_DAY) and an unchecked one is
    ''' forced to 0, which discards any typed value.
    ''' </summary>
    Sub Su_Kien_Form()
        Try
            ' The outer NAP checkbox is cleared and hidden here, so the block at 103 then keeps
            ' txt_V_NAP_NGOAI hidden at 0. TAI_DAY is made visible only for this wall type.
            If cob_LOAI_VACH.Text = "Vách biên" Then
                chb_V_NAP_NGOAI.Checked = False
                chb_V_NAP_NGOAI.Visible = False
                txt_V_NAP_NGOAI.Visible = False
                Label21.Visible = False
                txt_V_NAP_NGOAI.Text = 0
                chb_TAI_DAY.Visible = True
                txt_V_NAP_NGOAI.Visible = False
                Label21.Visible = False
                txt_V_NAP_NGOAI.Text = 0
            ElseIf cob_LOAI_VACH.Text = "Vách giữa" Then
                ' txt_V_NAP_NGOAI is set to 200 here, but if its checkbox is unchecked, the block
                ' at 103 hides it and sets it back to 0. Combo text that matches neither branch
                ' skips both, and only the checkbox blocks apply.
                chb_TAI_DAY.Checked = False
                chb_V_NAP_NGOAI.Visible = True
                txt_V_NAP_NGOAI.Visible = True
                Label21.Visible = True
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
            ' TAI_DAY defaults to 300, where the other checked fields default to 200.
            If chb_TAI_DAY.Checked = True Then
                txt_TAI_DAY.Visible = True
                Label15.Visible = True
                txt_TAI_DAY.Text = 300
            Else
                txt_TAI_DAY.Visible = False
                Label15.Visible = False
                txt_TAI_DAY.Text = 0
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub

    ''' <summary>
    ''' Settings are loaded before the first redraw so the preview reflects the restored values.
    ''' Su_Kien_Form is not called here, so restored text is not overwritten by defaults.
    ''' </summary>
    Private Sub Vach_be_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        RegistryHelper_lanhto.LoadAllSettings("vallaVan\Vach_be", Me)
        ve_hinh()
    End Sub

    ''' <summary>
    ''' Only AutoCAD runtime exceptions are swallowed, here and in Su_Kien_Form. Any other exception
    ''' propagates to the event handler that called it.
    ''' </summary>
    Sub ve_hinh()
        Try
            newbitmap11(Picture_2)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception

        End Try
    End Sub

End Class

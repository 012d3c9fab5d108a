''' <summary>
''' Dialog that returns OK from its button and, when isChangeSBV is True, hides lblAttTBV and
''' cbxAttTBV on load.
''' </summary>
Public Class frm_block_khung_ten
    ''' <summary>
    ''' Set this before the form is shown, because the Load handler reads it only once.
    ''' </summary>
    Public isChangeSBV As Boolean = False
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub frmSelectATT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblAttTBV.Visible = Not isChangeSBV
        cbxAttTBV.Visible = Not isChangeSBV
    End Sub
End Class

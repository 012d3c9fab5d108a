''' <summary>
''' Length of the bent bar of slab bar types 3 and 7: the caller fills the span (txtSpanLen) and a
''' proposed bar length (txtBarLen); OK hands the bar length on in SYS_DIALOG_RESULT_INTEGER_1.
''' </summary>
Public Class frmBarMu1_Setting
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtSpanLen As New TextBox With {.Name = "txtSpanLen", .Location = New Point(130, 12), .Width = 100, .ReadOnly = True}
    Friend WithEvents txtBarLen As New TextBox With {.Name = "txtBarLen", .Location = New Point(130, 40), .Width = 100}
    Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK", .Location = New Point(40, 76)}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .Location = New Point(130, 76), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Name = "frmBarMu1_Setting"
        Text = "Chiều dài thép"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(250, 112)
        Controls.AddRange({New Label With {.Text = "Nhịp:", .Location = New Point(12, 15)}, txtSpanLen,
                           New Label With {.Text = "Chiều dài thép:", .Location = New Point(12, 43)}, txtBarLen, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SYS_DIALOG_RESULT_INTEGER_1 = CInt(Val(txtBarLen.Text))
        DialogResult = DialogResult.OK
    End Sub
End Class

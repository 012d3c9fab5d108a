''' <summary>
''' Lengths of the two bent ends of slab bar types 4 and 8: the caller fills each span
''' (txtSpanLen_1/_2) and a proposed length (txtBarLen_1/_2); OK hands the lengths on in
''' SYS_DIALOG_RESULT_INTEGER_1 and SYS_DIALOG_RESULT_INTEGER_2.
''' </summary>
Public Class frmBarMu2_Setting
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtSpanLen_1 As New TextBox With {.Name = "txtSpanLen_1", .Location = New Point(130, 12), .Width = 100, .ReadOnly = True}
    Friend WithEvents txtBarLen_1 As New TextBox With {.Name = "txtBarLen_1", .Location = New Point(130, 40), .Width = 100}
    Friend WithEvents txtSpanLen_2 As New TextBox With {.Name = "txtSpanLen_2", .Location = New Point(130, 76), .Width = 100, .ReadOnly = True}
    Friend WithEvents txtBarLen_2 As New TextBox With {.Name = "txtBarLen_2", .Location = New Point(130, 104), .Width = 100}
    Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK", .Location = New Point(40, 140)}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .Location = New Point(130, 140), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Name = "frmBarMu2_Setting"
        Text = "Chiều dài thép"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(250, 176)
        Controls.AddRange({New Label With {.Text = "Nhịp 1:", .Location = New Point(12, 15)}, txtSpanLen_1,
                           New Label With {.Text = "Chiều dài thép 1:", .Location = New Point(12, 43)}, txtBarLen_1,
                           New Label With {.Text = "Nhịp 2:", .Location = New Point(12, 79)}, txtSpanLen_2,
                           New Label With {.Text = "Chiều dài thép 2:", .Location = New Point(12, 107)}, txtBarLen_2, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SYS_DIALOG_RESULT_INTEGER_1 = CInt(Val(txtBarLen_1.Text))
        SYS_DIALOG_RESULT_INTEGER_2 = CInt(Val(txtBarLen_2.Text))
        DialogResult = DialogResult.OK
    End Sub
End Class

''' <summary>
''' How frmDrawSection takes the section's axes or beam edges: 1 picks points, 2 takes the points of
''' selected lines (SYS_DIALOG_RESULT_INTEGER_1 on OK).
''' </summary>
Public Class frmDrawSection_OPER
    Inherits System.Windows.Forms.Form

    Friend WithEvents radPoints As New RadioButton With {.Name = "radPoints", .Text = "Chọn các điểm", .Location = New Point(12, 12), .Width = 200, .Checked = True}
    Friend WithEvents radLines As New RadioButton With {.Name = "radLines", .Text = "Chọn các đường", .Location = New Point(12, 38), .Width = 200}
    Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK", .Location = New Point(40, 72)}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .Location = New Point(130, 72), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Name = "frmDrawSection_OPER"
        Text = "Chọn trục / biên"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(240, 108)
        Controls.AddRange({radPoints, radLines, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SYS_DIALOG_RESULT_INTEGER_1 = If(radLines.Checked, 2, 1)
        DialogResult = DialogResult.OK
    End Sub
End Class

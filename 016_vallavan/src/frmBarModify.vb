''' <summary>
''' Edits one slab bar (MCS_SXCAD): the caller selects its diameter in cboBar_Fi and fills spacing
''' (txtBar_A), bar count (txtQuantity) and drawing scale (txtDrawScale); OK hands diameter, spacing
''' and count on in SYS_DIALOG_RESULT_INTEGER_1..3 and a scale above 0 in SYS_Draw_Scale_SAN_SAN.
''' </summary>
Public Class frmBarModify
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboBar_Fi As New ComboBox With {.Name = "cboBar_Fi", .Location = New Point(130, 12), .Width = 100, .DropDownStyle = ComboBoxStyle.DropDownList}
    Friend WithEvents txtBar_A As New TextBox With {.Name = "txtBar_A", .Location = New Point(130, 40), .Width = 100}
    Friend WithEvents txtQuantity As New TextBox With {.Name = "txtQuantity", .Location = New Point(130, 68), .Width = 100}
    Friend WithEvents txtDrawScale As New TextBox With {.Name = "txtDrawScale", .Location = New Point(130, 96), .Width = 100, .Text = "25"}
    Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "OK", .Location = New Point(40, 132)}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .Location = New Point(130, 132), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Name = "frmBarModify"
        Text = "Sửa thép sàn"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(250, 168)
        cboBar_Fi.Items.AddRange(New Object() {6, 8, 10, 12, 14, 16, 18, 20, 22, 25, 28, 32})
        Controls.AddRange({New Label With {.Text = "Đường kính:", .Location = New Point(12, 15)}, cboBar_Fi,
                           New Label With {.Text = "Khoảng cách:", .Location = New Point(12, 43)}, txtBar_A,
                           New Label With {.Text = "Số lượng:", .Location = New Point(12, 71)}, txtQuantity,
                           New Label With {.Text = "Tỷ lệ bản vẽ:", .Location = New Point(12, 99)}, txtDrawScale, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        SYS_DIALOG_RESULT_INTEGER_1 = CInt(Val(cboBar_Fi.Text))
        SYS_DIALOG_RESULT_INTEGER_2 = CInt(Val(txtBar_A.Text))
        SYS_DIALOG_RESULT_INTEGER_3 = CInt(Val(txtQuantity.Text))
        If Val(txtDrawScale.Text) > 0 Then SYS_Draw_Scale_SAN_SAN = CInt(Val(txtDrawScale.Text))
        DialogResult = DialogResult.OK
    End Sub
End Class

Imports Autodesk.AutoCAD.EditorInput
''' <summary>
''' "Chèn tên và ký hiệu bản vẽ" of the sheet numbering window: the drawing's name and its sheet
''' code, written as two lines of text at a picked point (code under name), in the numbering's
''' text height, scale and layer.
''' </summary>
Public Class frm_chen_text
    Inherits System.Windows.Forms.Form

    Friend WithEvents txtTen As New TextBox With {.Name = "txtTen", .Location = New Point(110, 12), .Width = 220}
    Friend WithEvents txtKyHieu As New TextBox With {.Name = "txtKyHieu", .Location = New Point(110, 42), .Width = 220}
    Friend WithEvents btnOK As New Button With {.Name = "btnOK", .Text = "Chèn", .Location = New Point(174, 76)}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Hủy", .Location = New Point(255, 76), .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Chèn tên và ký hiệu bản vẽ"
        ClientSize = New Size(345, 112)
        FormBorderStyle = FormBorderStyle.FixedDialog
        Controls.Add(New Label With {.Text = "Tên bản vẽ:", .Location = New Point(12, 15), .AutoSize = True})
        Controls.Add(New Label With {.Text = "Ký hiệu bản vẽ:", .Location = New Point(12, 45), .AutoSize = True})
        Controls.AddRange({txtTen, txtKyHieu, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Hide()
        Dim pr As PromptPointResult = doc.Editor.GetPoint(vbLf & "Chọn điểm chèn tên bản vẽ: ")
        If pr.Status = PromptStatus.OK Then
            Dim h As Double = SYS_Text_Heigth * SYS_Scale
            Using doc.LockDocument()
                AddLText_STT(pr.Value.X, pr.Value.Y, txtTen.Text, h, SYS_Text_Layer)
                AddLText_STT(pr.Value.X, pr.Value.Y - SYS_Row_Heigth * SYS_Scale, txtKyHieu.Text, h, SYS_Text_Layer)
            End Using
            DialogResult = DialogResult.OK
        End If
        Close()
    End Sub
End Class

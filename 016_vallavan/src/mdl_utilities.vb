' Limits TextBoxes anywhere under a container to digits and control keys by walking its child
' controls recursively and attaching a KeyPress filter, skipping the TextBox held in
' TextboxtLoaitru, which must be set before ChiChoNhapSo runs.
Option Strict Off
Imports System.Windows.Forms
Module mdl_utilities
    Public TextboxtLoaitru As TextBox

    Public Sub ChiChoNhapSo(ByVal ct As Control)
        For Each textboxes As Control In ct.Controls
            AddHandlerToTextBox(textboxes)
        Next
    End Sub
    Private Sub AddHandlerToTextBox(ByVal ctrl As Control)
        If TypeOf ctrl Is TextBox AndAlso Not ctrl.Equals(TextboxtLoaitru) Then
            AddHandler CType(ctrl, TextBox).KeyPress, AddressOf txt_IntegerOnly_KeyPress
        ElseIf ctrl.HasChildren Then
            For Each textboxes As Control In ctrl.Controls
                AddHandlerToTextBox(textboxes)
            Next
        End If
    End Sub
    Private Sub txt_IntegerOnly_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Control characters such as Backspace pass, while any other non-digit, including a minus
        ' sign or decimal point, is swallowed.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

End Module

' Manages one structural member (cau kien) and the steel bar detail rows stacked in its Goals
' table layout. Focusing the name or quantity box, or clicking delete, asks the parent form to
' activate this member with the bar it last selected. ActiveThep moves the highlight between bars,
' copies the bar's text fields into its Steel object and hands that to the form's ReadSteel.
' Editing the member quantity or name pushes the new values into every bar it holds.
Imports vallavan.Tao_Thep

Public Class ucChiTietCaukien
    Property GrandParent As TaoThepFrm
    Property LastThep As ucChiTietThep
    Property Theps As List(Of ucChiTietThep)

    
    Private Sub ucChiTietCaukien_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If (Theps Is Nothing) Then Theps = New List(Of ucChiTietThep)

        AddHandler TenCK.GotFocus, AddressOf this_GotFocus
        AddHandler SoluongCK.GotFocus, AddressOf this_GotFocus
        AddHandler bDelete.Click, AddressOf this_GotFocus
    End Sub

    Private Function this_GotFocus() As Boolean
        If Not GrandParent Is Nothing Then
            ' Skips activation when this member is already the form's current one.
            If Not (GrandParent.CauKien Is Me) Then GrandParent.ActiveCK(Me, LastThep)
        End If
        Return True
    End Function


    Property ChiTietThep As ucChiTietThep

    Sub ActiveThep(ByVal ctk As ucChiTietThep)

        If Not ctk Is Nothing Then
            ' A bar from another member first activates that member, with no remembered bar.
            If Not (GrandParent.CauKien Is ctk.CauKien) Then GrandParent.ActiveCK(ctk.CauKien, Nothing)
            If ChiTietThep IsNot Nothing Then
                ChiTietThep.BackColor = System.Drawing.SystemColors.Control
                ' Stores the outgoing bar on its own member, so refocusing that member restores
                ' it.
                ChiTietThep.CauKien.LastThep = ChiTietThep
            End If

            ChiTietThep = ctk
            ChiTietThep.BackColor = System.Drawing.SystemColors.MenuHighlight
            If Not ChiTietThep.Steel Is Nothing Then
                ' ctk is ChiTietThep here, so the bar's own text boxes are copied into its Steel.
                ChiTietThep.Steel.SH = ctk.SH.Text
                ChiTietThep.Steel.SL1 = ctk.SL1.Text
                ChiTietThep.Steel.SLA = ctk.SLA.Text
                ChiTietThep.Steel.DAI = ctk.Dai.Text

                GrandParent.ReadSteel(ChiTietThep.Steel)
            End If
        End If
    End Sub


    Sub DeleteThep(ByVal ctk As ucChiTietThep)
        If (MessageBox.Show("Bạn có muốn loại bỏ thanh thép SH: " & ctk.SH.Text & " Số lượng: " & ctk.SL1.Text & "/" & _
                ctk.SLA.Text & " Chiều dài: " & ctk.Dai.Text & " hay không?", "sxCAD | Thống kê thép | www.cadtools.example", MessageBoxButtons.YesNoCancel) = DialogResult.Yes) Then
            ' Rows below the removed one move up by one; deleting row 2 of rows 0 to 4 moves rows
            ' 3 and 4 to 2 and 3.
            Dim i As Integer = Goals.GetRow(ctk)
            For Each a As Control In Goals.Controls
                If Goals.GetRow(a) > i Then
                    Goals.SetRow(a, Goals.GetRow(a) - 1)
                End If
            Next

            Theps.Remove(ctk)
            ' The table always keeps at least one row style.
            If Goals.RowCount > 1 Then
                Goals.RowStyles.RemoveAt(Goals.RowCount - 1)
            
                Goals.RowCount -= 1
            End If

            ' The last remaining bar becomes selected.
            If Theps.Count > 0 Then
                ChiTietThep = Theps.LastOrDefault
                ActiveThep(ChiTietThep)
            Else
                ChiTietThep = Nothing
            End If

            Goals.Controls.Remove(ctk)
            Goals.Height -= ctk.Height
            ' The control stays 80 pixels taller than the table.
            Me.Height = Goals.Height + 80

        End If
    End Sub

    Private Sub bDelete_Click(sender As Object, e As EventArgs) Handles bDelete.Click
        GrandParent.DeleteCK(Me)
    End Sub

    Private Sub mSoluongCK_TextChanged(sender As Object, e As EventArgs) Handles SoluongCK.TextChanged
        For Each ctTheps As ucChiTietThep In Theps
            ' Bar totals change only when the parsed quantity is positive; quantity 3 and SL1 4
            ' give SLA 12.
            If (Maths.ToInt(SoluongCK.Text, 0) > 0) Then
                ctTheps.SLA.Text = (Maths.ToInt(SoluongCK.Text, 0) * Maths.ToInt(ctTheps.SL1.Text, 0)).ToString()
                If (ctTheps.Steel IsNot Nothing) Then
                    ctTheps.Steel.SLA = ctTheps.SLA.Text
                End If
            End If

        Next
    End Sub

    
    Private Sub mTenCK_TextChanged(sender As Object, e As EventArgs) Handles TenCK.TextChanged
        ' The list is created here too, in case the text changes before Load runs.
        If (Theps Is Nothing) Then Theps = New List(Of ucChiTietThep)

        For Each ctTheps As ucChiTietThep In Theps
            ' An empty name leaves each Steel's previous name in place.
            If Not String.IsNullOrEmpty(TenCK.Text) Then
                If (ctTheps.Steel IsNot Nothing) Then
                    ctTheps.Steel.CauKien = TenCK.Text
                End If
            End If

        Next
    End Sub
End Class

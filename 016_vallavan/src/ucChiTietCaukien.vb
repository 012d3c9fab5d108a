''' <summary>
''' A user control that holds a list of ucChiTietThep bar rows laid out in the Goals table and keeps
''' them in step with GrandParent. Focusing the name or quantity box, or clicking delete, makes
''' GrandParent activate this control. ActiveThep highlights one row, stores the previously active
''' row in its owner's LastThep, copies the row's text into its Steel and passes that to ReadSteel.
''' DeleteThep closes the gap in the table and activates the last remaining row. Name and quantity
''' edits are pushed into every row's Steel.
''' </summary>
Public Class ucChiTietCaukien
    Public Property GrandParent As TaoThepFrm

    Public Property LastThep As ucChiTietThep
    Public Property Theps As List(Of ucChiTietThep)
    Public Property ChiTietThep As ucChiTietThep

    Private Sub ucChiTietCaukien_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Theps may be assigned before Load, so it is only created here when still Nothing.
        If Theps Is Nothing Then Theps = New List(Of ucChiTietThep)
        AddHandler TenCK.GotFocus, AddressOf this_GotFocus
        AddHandler SoluongCK.GotFocus, AddressOf this_GotFocus
        AddHandler bDelete.Click, AddressOf this_GotFocus
    End Sub
    ''' <summary>
    ''' Also wired to bDelete.Click, so a delete click asks GrandParent to activate this control
    ''' too.
    ''' </summary>
    Private Function this_GotFocus() As Boolean
        If GrandParent IsNot Nothing Then
            With GrandParent
                If .CauKien IsNot Me Then
                    .ActiveCK(Me, Me.LastThep)
                End If
            End With
        End If
        Return True
    End Function
    Public Sub ActiveThep(ctk As ucChiTietThep)
        If ctk Is Nothing Then Return
        ' A row owned by another control first makes GrandParent activate that control, passing
        ' Nothing as the row.
        If GrandParent.CauKien IsNot ctk.CauKien Then
            GrandParent.ActiveCK(ctk.CauKien, Nothing)
        End If
        If ChiTietThep IsNot Nothing Then
            ChiTietThep.BackColor = SystemColors.Control
            ' Storing the outgoing row in its owner's LastThep lets this_GotFocus reselect it
            ' later.
            ChiTietThep.CauKien.LastThep = ChiTietThep
        End If
        ChiTietThep = ctk
        ChiTietThep.BackColor = SystemColors.MenuHighlight
        If ChiTietThep.Steel IsNot Nothing Then
            ChiTietThep.Steel.SH = ctk.SH.Text
            ChiTietThep.Steel.SL1 = ctk.SL1.Text
            ChiTietThep.Steel.SLA = ctk.SLA.Text
            ChiTietThep.Steel.DAI = ctk.Dai.Text
            GrandParent.ReadSteel(ChiTietThep.Steel)
        End If
    End Sub
    Public Sub DeleteThep(ctk As ucChiTietThep)
        If MessageBox.Show("Bạn có muốn loại bỏ thanh thép SH: " & ctk.SH.Text & " Số lượng: " & ctk.SL1.Text & "/" & ctk.SLA.Text & " Chiều dài: " & ctk.Dai.Text & " hay không?", "sxCAD | Thống kê thép | www.cadtools.example", MessageBoxButtons.YesNoCancel) = DialogResult.Yes Then
            ' Later rows move up by one; deleting row 2 of 5 moves rows 3, 4 and 5 to 2, 3 and 4.
            Dim row = Goals.GetRow(ctk)
            For Each ctl As Control In Goals.Controls
                If Goals.GetRow(ctl) > row Then
                    Goals.SetRow(ctl, Goals.GetRow(ctl) - 1)
                End If
            Next

            Theps.Remove(ctk)

            ' remove row
            If Goals.RowCount > 1 Then
                Goals.RowStyles.RemoveAt(Goals.RowCount - 1)
                Goals.RowCount -= 1
            End If

            ' active last Thep In List
            If Theps.Count > 0 Then
                ' Clearing this stops ActiveThep from saving the deleted row as LastThep.
                If ChiTietThep Is ctk Then ChiTietThep = Nothing
                ActiveThep(Theps.LastOrDefault())
            Else
                ChiTietThep = Nothing
            End If

            ' delete object control
            Goals.Controls.Remove(ctk)
            Goals.Height -= ctk.Height
            Me.Height = Goals.Height + 80
        End If
    End Sub
    Private Sub bDelete_Click(sender As Object, e As EventArgs) Handles bDelete.Click
        GrandParent.DeleteCK(Me)
    End Sub

    Private Sub mSoluongCK_TextChanged(sender As Object, e As EventArgs) Handles SoluongCK.TextChanged
        For Each ctk In Theps
            ' With quantity 3 and SL1 of 4, SLA becomes 12; a quantity that ToInt does not turn
            ' into a positive number leaves SLA unchanged.
            If Tao_Thep.Maths.ToInt(SoluongCK.Text, 0) > 0 Then
                ctk.SLA.Text = (Tao_Thep.Maths.ToInt(SoluongCK.Text, 0) * Tao_Thep.Maths.ToInt(ctk.SL1.Text, 0)).ToString()
                If ctk.Steel IsNot Nothing Then
                    ctk.Steel.SLA = ctk.SLA.Text
                End If
            End If
        Next
    End Sub

    Private Sub mTenCK_TextChanged(sender As Object, e As EventArgs) Handles TenCK.TextChanged
        If Theps Is Nothing Then Theps = New List(Of ucChiTietThep)
        For Each ctk In Theps
            ' An empty name is not copied into the Steel objects.
            If Not String.IsNullOrEmpty(TenCK.Text) Then
                If ctk.Steel IsNot Nothing Then
                    ctk.Steel.CauKien = TenCK.Text
                End If
            End If
        Next
    End Sub
End Class

' Edits one steel entry: each text change is copied into the bound Steel object, and focusing or
' clicking an input makes this row the active steel of its owning component.
Imports vallavan.Tao_Thep

Public Class ucChiTietThep
    Public Property CauKien As ucChiTietCaukien
    Public Property Steel As Tao_Thep.SteelInfor
    Public Property GrandParent As TaoThepFrm

    Private Sub ucChiTietThep_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddHandler SH.GotFocus, AddressOf this_GotFocus
        AddHandler SL1.GotFocus, AddressOf this_GotFocus
        AddHandler SLA.GotFocus, AddressOf this_GotFocus
        AddHandler Dai.GotFocus, AddressOf this_GotFocus
        AddHandler PT.GotFocus, AddressOf this_GotFocus
        AddHandler PT.Click, AddressOf this_GotFocus
        AddHandler tLayout.Click, AddressOf this_GotFocus
    End Sub

    Private Function this_GotFocus() As Boolean
        ' Switch the form's active component before calling ActiveThep, so the row is activated
        ' within the component now in focus.
        If (Not GrandParent Is Nothing) AndAlso (Not GrandParent.CauKien Is Me.CauKien) Then GrandParent.ActiveCK(Me.CauKien, Nothing)

        CauKien.ActiveThep(Me)
        Return True
    End Function

    Private Sub _SH_TextChanged(sender As Object, e As EventArgs) Handles SH.TextChanged
        If Not Me.Steel Is Nothing Then
            Me.Steel.SH = Me.SH.Text
        End If
    End Sub

    Private Sub _Dai_TextChanged(sender As Object, e As EventArgs) Handles Dai.TextChanged
        If Not Me.Steel Is Nothing Then
            ' Length is stored only when it parses above zero, so "0", blank or non-numeric text
            ' keeps the previous DAI.
            If Maths.ToDouble(Dai.Text, 0) > 0 Then Me.Steel.DAI = Dai.Text
        End If
    End Sub

    Private Sub _SL1_TextChanged(sender As Object, e As EventArgs) Handles SL1.TextChanged
        If Not Me.Steel Is Nothing Then Me.Steel.SL1 = Me.SL1.Text
        ' Total equals per-component count times component quantity, with unparseable text as 0;
        ' for example 4 × 3 gives "12", which then reaches Steel.SLA through _SLA_TextChanged.
        Me.SLA.Text = (Maths.ToInt(Me.SL1.Text, 0) * Maths.ToInt(CauKien.SoluongCK.Text, 0)).ToString
    End Sub

    Private Sub _SLA_TextChanged(sender As Object, e As EventArgs) Handles SLA.TextChanged
        If Not Me.Steel Is Nothing Then
            Me.Steel.SLA = Me.SLA.Text
        End If
    End Sub

End Class

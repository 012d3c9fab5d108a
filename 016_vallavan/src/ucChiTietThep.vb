' Binds one steel row's text boxes to a Steel object and keeps the selection in step. A focus or
' click first activates this row's component on the grandparent form when that form holds another
' one, then activates this row in the component.
Imports System.Windows.Forms
Imports vallavan.Tao_Thep

Public Class ucChiTietThep

    Public Property CauKien As ucChiTietCaukien

    Property Steel As SteelInfor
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


    ''' <summary>
    ''' VB's relaxed delegate conversion lets this parameterless function handle both GotFocus and
    ''' Click; its return value is ignored.
    ''' </summary>
    Private Function this_GotFocus() As Boolean
        If GrandParent IsNot Nothing Then
            If Not GrandParent.CauKien Is CauKien Then GrandParent.ActiveCK(CauKien, Nothing)
        End If
        CauKien.ActiveThep(Me)

        Return True
    End Function

    Private Sub _SH_TextChanged(sender As Object, e As EventArgs) Handles SH.TextChanged
        If Steel IsNot Nothing Then
            Steel.SH = SH.Text
        End If
    End Sub

    Private Sub _Dai_TextChanged(sender As Object, e As EventArgs) Handles Dai.TextChanged

        If Steel IsNot Nothing Then
            ' Only text parsing above zero is stored, so blank or zero input leaves the previous
            ' DAI.
            If Dai.Text.ToDouble(0) > 0 Then
                Steel.DAI = Dai.Text
            End If
        End If
    End Sub

    Private Sub _SL1_TextChanged(sender As Object, e As EventArgs) Handles SL1.TextChanged
        If Steel IsNot Nothing Then
            Steel.SL1 = SL1.Text
        End If
        ' Runs even without Steel: SL1 3 times component quantity 4 gives SLA 12, whose handler
        ' then stores it.
        SLA.Text = (Tao_Thep.Maths.ToInt(SL1.Text, 0) * Tao_Thep.Maths.ToInt(CauKien.SoluongCK.Text, 0)).ToString
    End Sub

    Private Sub _SLA_TextChanged(sender As Object, e As EventArgs) Handles SLA.TextChanged
        If Steel IsNot Nothing Then
            Steel.SLA = SLA.Text
        End If
    End Sub
End Class

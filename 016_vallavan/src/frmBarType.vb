''' <summary>
''' Acts as a picker in which each clicked picture stores a fixed number in the shared SYS_BAR_TYPE,
''' calls Set_Pic_Bar_Type and then closes the form. Every handler runs the same three steps in the
''' same order. Numbers 1 to 9 come from picType1 to picType9, and two extra pictures repeat earlier
''' values.
''' </summary>
Public Class frmBarType
    Private Sub picType1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType1.Click
        ' The value is stored before Set_Pic_Bar_Type runs, so that call happens after the shared
        ' setting has already changed.
        SYS_BAR_TYPE = 1
        Call Set_Pic_Bar_Type()
        ' Closing comes last, so the form stays open until Set_Pic_Bar_Type returns.
        Me.Close()
    End Sub

    Private Sub picType2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType2.Click
        SYS_BAR_TYPE = 2
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType3.Click
        SYS_BAR_TYPE = 3
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType4.Click
        SYS_BAR_TYPE = 4
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType5.Click
        SYS_BAR_TYPE = 5
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType6.Click
        SYS_BAR_TYPE = 6
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType7.Click
        SYS_BAR_TYPE = 7
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType8.Click
        SYS_BAR_TYPE = 8
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType9.Click
        SYS_BAR_TYPE = 9
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ' Stores 7, the same value as picType7, so either picture gives the same result.
        SYS_BAR_TYPE = 7
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Stores 2, the same value as picType2.
        SYS_BAR_TYPE = 2
        Call Set_Pic_Bar_Type()
        Me.Close()
    End Sub
End Class

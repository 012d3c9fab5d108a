' Lets the user choose one of nine bar types by clicking a picture. Each click handler stores its
' fixed number, 1 through 9, in the shared SYS_BAR_TYPE, calls Set_Pic_Bar_Type and then closes
' the form. The nine handlers differ only in the number they store, so the choice remains in
' SYS_BAR_TYPE after the form is gone.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Interop
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices

''' <summary>
''' Closing the form without clicking a picture leaves SYS_BAR_TYPE unchanged, because only the
''' click handlers assign it.
''' </summary>
Public Class frmBarType

    Private Sub picType1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType1.Click
        ' The number is stored before Set_Pic_Bar_Type runs, so that call already sees the new
        ' selection. picType1 gives 1, picType2 gives 2, and so on up to picType9 with 9.
        SYS_BAR_TYPE = 1
        Set_Pic_Bar_Type()
        ' Me.Close comes last, so the form stays open until the value is stored and
        ' Set_Pic_Bar_Type has returned.
        Me.Close()
    End Sub

    Private Sub picType2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType2.Click
        SYS_BAR_TYPE = 2
        Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType3.Click
        SYS_BAR_TYPE = 3
        Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType4.Click
        SYS_BAR_TYPE = 4
        Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType5.Click
        SYS_BAR_TYPE = 5
        Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType6.Click
        SYS_BAR_TYPE = 6
        Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType7.Click
        SYS_BAR_TYPE = 7
        Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType8.Click
        SYS_BAR_TYPE = 8
        Set_Pic_Bar_Type()
        Me.Close()
    End Sub

    Private Sub picType9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType9.Click
        SYS_BAR_TYPE = 9
        Set_Pic_Bar_Type()
        Me.Close()
    End Sub
End Class

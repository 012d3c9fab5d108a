''' <summary>
''' The plans (floors) of the project in grid Data1: ID, label, level. Rows may be edited, deleted
''' or added (butAdd); OK moves each kept plan to its new place with Plan_Copy_To and saves the project.
''' </summary>
Public Class frmMain_Plan

    Private Sub butOK_Click(sender As Object, e As EventArgs) Handles butOK.Click
        Dim n As Integer = 0
        For Each Row As DataGridViewRow In Data1.Rows
            If n >= Plan_List.Length - 1 Then Continue For
            n += 1
            If Val(Row.Cells(0).Value) >= 1 Then
                Plan_Copy_To(Val(Row.Cells(0).Value), n)
            Else
                Plan_List(n).B_CODE = Return_Project_New_Code()
                Plan_List(n).D_Beam_Num = 0
            End If
            Plan_List(n).A_Label = Row.Cells(1).Value
            Plan_List(n).C_Level = Val(Row.Cells(2).Value)
        Next
        Plan_Num = n
        Relist_Plan_List()
        Project_Save()
        Me.Close()
    End Sub

    Private Sub butAdd_Click(sender As Object, e As EventArgs) Handles butAdd.Click
        Data1.Rows.Add("", "Tang " & (Data1.Rows.Count + 1), 0)
    End Sub

    Private Sub butCancel_Click(sender As Object, e As EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub
End Class

' Sets the height of the row of the parent Grid that holds a control or nested Grid, where a
' height of 0 hides the row. Control versions report exceptions through EDs.Princ, while Grid
' versions let them propagate.
Imports System.Windows.Controls
Imports vallavan.sxBasic.VbLanguageExts

Module WPFsExts
    <System.Runtime.CompilerServices.Extension()>
    Sub HideThisRow(obj As Control)
        obj.ShowThisRow(0.0)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Sub ShowThisRow(obj As Control, dk As Boolean)
        ' True gives a fixed 25-pixel row, and False gives 0, which hides it.
        obj.ShowThisRow(If(dk, 25, 0))
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Sub ShowThisRow(obj As Control, Optional height As Double = 25)
        Try
            Dim parent = TryCast(obj.Parent, System.Windows.Controls.Grid)
            If obj.IsNN AndAlso parent.IsNN Then
                ' Grid.GetRow reads the attached row index, so the row definition at that index
                ' gets a pixel height.
                parent.RowDefinitions.Item(System.Windows.Controls.Grid.GetRow(obj)).Height = New System.Windows.GridLength(height)
            End If
        Catch ex As System.Exception
            ' A failure, such as a row index beyond the parent's RowDefinitions, is reported
            ' instead of thrown.
            EDs.Princ("ShowThisRow: " & ex.Message, "")
        End Try
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Sub HideThisRow(obj As Grid)
        Dim parent = TryCast(obj.Parent, System.Windows.Controls.Grid)
        If parent IsNot Nothing Then parent.RowDefinitions.Item(System.Windows.Controls.Grid.GetRow(obj)).Height = New System.Windows.GridLength(0)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Sub ShowThisRow(obj As Grid, height As Double)
        Dim parent = TryCast(obj.Parent, System.Windows.Controls.Grid)
        ' The nested grid takes the same pixel height as its row, so 40 sets both to 40.
        obj.Height = height
        If parent IsNot Nothing Then parent.RowDefinitions.Item(System.Windows.Controls.Grid.GetRow(obj)).Height = New System.Windows.GridLength(obj.Height)
    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Sub ShowThisRow(obj As Grid, dk As Boolean)
        If dk = False Then
            obj.HideThisRow()
        Else
            Dim parent = TryCast(obj.Parent, System.Windows.Controls.Grid)
            If parent IsNot Nothing Then
                ' Auto sizes the row to the nested grid's content.
                parent.RowDefinitions.Item(System.Windows.Controls.Grid.GetRow(obj)).Height = New System.Windows.GridLength(1, System.Windows.GridUnitType.Auto)
            End If
        End If
    End Sub

End Module

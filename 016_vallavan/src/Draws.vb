' Small formatting helpers that turn numbers into fixed-decimal strings and draw full grid borders
' on an Excel range through Office interop.
Imports Microsoft.Office.Interop
Public Class Draws
    Public Shared Function ToStr(d As Double, Optional i As Integer = 2) As String
        Dim frm As String = "0"
        ' For i = 2 the format becomes "0.00", so 3.14159 gives "3.14". With i = 0,
        ' Math.Round(2.5, 0) rounds to even and gives "2". A negative i makes Math.Round throw.
        If i > 0 Then
            frm = "0."
            For n = 0 To i - 1
                frm += "0"
            Next
        End If
        Return Math.Round(d, i).ToString(frm)
    End Function
    Public Shared Sub BorderAll(rgall As Excel.Range)
        ' The four outer edges plus both inside directions draw a continuous line around every
        ' cell of the range.
        With rgall.Borders
            .Item(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
        End With
    End Sub
End Class

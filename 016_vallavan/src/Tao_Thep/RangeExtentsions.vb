' Provides two extension methods on Excel ranges that draw continuous border lines: one boxes
' every cell, the other frames only the range's outer edge. Both set just LineStyle, so any border
' weight or color already on the range is left as it was.
Imports Microsoft.Office.Interop
Namespace Tao_Thep
Friend Module RangeExtentsions
    <System.Runtime.CompilerServices.Extension()>
    Public Sub BorderAll(ByVal rgall As Excel.Range)
        With rgall.Borders
            .Item(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
            ' The inside items cover lines between cells; in a 3-row by 2-column range, the
            ' horizontal item draws 2 lines between rows and the vertical item draws 1.
            .Item(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlContinuous
        End With
    End Sub
    ''' <summary>
    ''' The four edge items apply to the whole range's perimeter, giving one outer frame rather than
    ''' a box per cell.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension()>
    Public Sub BorderOutside(ByVal rgall As Excel.Range)
        With rgall.Borders
            .Item(Excel.XlBordersIndex.xlEdgeTop).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlEdgeBottom).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlEdgeLeft).LineStyle = Excel.XlLineStyle.xlContinuous
            .Item(Excel.XlBordersIndex.xlEdgeRight).LineStyle = Excel.XlLineStyle.xlContinuous
            ' Inner borders are cleared explicitly, so calling this after BorderAll removes the
            ' inner grid.
            .Item(Excel.XlBordersIndex.xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlLineStyleNone
            .Item(Excel.XlBordersIndex.xlInsideVertical).LineStyle = Excel.XlLineStyle.xlLineStyleNone
        End With
    End Sub
End Module
End Namespace

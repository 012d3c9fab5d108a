' Describes a merged range of grid cells and gathers the text inside it. Address turns zero-based
' indexes into a spreadsheet range through Exportings.AllColumns, so rows 0 to 1 become 1 to 2.
' Contents marks each covered CellInfor as used and joins their texts column by column, top first.
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam
Namespace Tao_Thep
Public Class MergeCellInfor
    Public Property StartRow As Integer
    Public Property StartColumn As Integer
    Public Property EndRow As Integer
    Public Property EndColumn As Integer
    Public Function Address() As String
        Return $"{Exportings.AllColumns(StartColumn)}{1 + StartRow}:{Exportings.AllColumns(EndColumn)}{1 + EndRow}"
    End Function
    Public Function Contents(ByVal table As List(Of CellInfor), ByRef rot As Double) As String
        Dim textlist As New List(Of TextInfor)
        Dim con As Double
        For irow = StartRow To EndRow
            For jcol = StartColumn To EndColumn
                If table.Any(Function(x) x.Rpos = irow AndAlso x.Cpos = jcol) Then
                    Dim t = table.FirstOrDefault(Function(x) x.Rpos = irow AndAlso x.Cpos = jcol)
                    t.Used = True
                    If t.TextList.Any Then
                        textlist.AddRange(t.TextList)
                        ' rot ends up as the rotation of the first text in the last non-empty cell
                        ' visited.
                        rot = t.TextList.FirstOrDefault.Rotation
                    End If
                End If
            Next
        Next
        ' An empty range returns an empty string and leaves rot unchanged.
        If Not textlist.Any Then Return ""
        Dim elqd = textlist.FirstOrDefault.Extents3d
        ' The rounding step scales with the first text's size, so a text 40 wide and 8 high gives
        ' 0.000625 × 48 = 0.03, and X values that round alike then sort top first.
        con = 0.000625 * (elqd.Width + elqd.Height)
        Return String.Join(vbLf, textlist.OrderBy(Function(x) (x.Center.X.RoundUp(con))).ThenBy(Function(x) (-x.Center.Y.RoundUp(con))).Select(Function(x) x.TextString.RemoveWildcard))
    End Function
End Class
End Namespace

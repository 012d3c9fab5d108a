' Builds table rows for column types from TonghopCot.GetColumns. Each row gives a label, the B and
' H sizes, and the count.
Imports Autodesk.AutoCAD.EditorInput
Namespace Mat_Bang_Dam
Module DocMatbangCot
    ''' <summary>
    ''' Trich xuat dau hieu nhan dang cot 
    ''' CAU HINH THONG SO
    ''' </summary>
    Public Function ReadColumns(ed As Editor, ByRef rows As List(Of List(Of String))) As List(Of ColumnInfor)
        Dim Columns As List(Of ColumnInfor) = TonghopCot.GetColumns(Nothing)
        ' Rows are added in name order, but the returned list keeps GetColumns' own order. rows
        ' must already exist, because it is only appended to.
        For Each cot As ColumnInfor In Columns.OrderBy(Function(x) x.Name)
            Dim row As New List(Of String)
            ' The "0" format rounds the sizes to whole numbers, so B=300 and H=450 give the label
            ' "C1 (300x450)".
            row.Add(cot.Name & " (" & cot.B.ToString("0") & "x" & cot.H.ToString("0") & ")")
            row.Add(cot.B.ToString("0"))
            row.Add(cot.H.ToString("0"))
            row.Add(cot.Count.ToString)
            rows.Add(row)
        Next
        Return Columns
    End Function

End Module

End Namespace

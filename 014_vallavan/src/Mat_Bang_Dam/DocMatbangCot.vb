' Gets the column list from TonghopCot.GetColumns and appends one table row per column, in name
' order, to the caller's rows.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Dam
Module DocMatbangCot
    Public Function ReadColumns(ByVal ed As Editor, ByRef rows As List(Of List(Of String))) As List(Of ColumnInfor)
        Dim ketqua As List(Of ColumnInfor) = TonghopCot.GetColumns(Nothing)
        'In bang khoi luong:
        For Each item In ketqua.OrderBy(Function(x) x.Name)
            Dim objects As New List(Of String)
            ' Label joins the name with B x H rounded to whole numbers, e.g. B 220.4 and H 300
            ' give "C1 (220x300)".
            objects.Add(item.Name & " (" & item.B.ToString("0") & "x" & item.H.ToString("0") & ")")
            objects.Add(item.B.ToString("0")) 'Chiều rộng
            objects.Add(item.H.ToString("0")) 'Chiều cao
            objects.Add(item.Count.ToString)
            rows.Add(objects)
        Next
        ' Returned list keeps GetColumns' order; only the rows are sorted.
        Return ketqua
    End Function


End Module
End Namespace

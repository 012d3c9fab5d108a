' Builds a quantity-takeoff table for a single footing from data stored on a drawing line.
' Create_Data_DON asks the user to pick objects in the active AutoCAD document, reads the footing
' dimensions from the string extended data of a selected line, and turns them into a one-column
' DataTable of labelled formulas with rounded results. AllNumeric gates the parsing, so only a
' line carrying at least nine numeric fields produces a table.
Imports System.Data
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput


Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    Private Function Create_Data_DON(originData As String) As DataTable
        ' Runtime errors are not raised to the caller; execution resumes at the statement after
        ' the one that failed.
        On Error Resume Next
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim selectionResult As PromptSelectionResult = ed.GetSelection()
        Dim selectionSet As SelectionSet = selectionResult.Value
        ' An empty selection yields Nothing, and so does a selection in which no line qualifies,
        ' because the function then ends without a Return.
        If (selectionSet.Count = 0) Then Return Nothing
        Dim databaseConnection As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using scanTransaction As Transaction = databaseConnection.TransactionManager.StartTransaction
            For Each selectedItem As SelectedObject In selectionSet
                Dim ent As Entity = scanTransaction.GetObject(selectedItem.ObjectId, OpenMode.ForRead)
                If (ent.GetType().Name = "Line") Then
                    Dim lineEntity As Line = ent
                    Dim dbo As DBObject = (scanTransaction.GetObject(lineEntity.ObjectId, OpenMode.ForRead))
                    Dim rb_mn As ResultBuffer = dbo.GetXDataForApplication(mdl_mongdon.XData_mongdon)
                    If rb_mn <> Nothing Then
                        Dim data As String = ""
                        Dim rbEnumerator As ResultBufferEnumerator = rb_mn.GetEnumerator()
                        While (rbEnumerator.MoveNext())
                            Dim rb As TypedValue = rbEnumerator.Current()
                            ' Only the string entries (group code 1000) are kept, and when there
                            ' are several, the last one wins.
                            If (rb.TypeCode = 1000) Then data = rb.Value
                        End While
                        rb_mn.Dispose()
                        ' The fields are separated by "^" and are read by position: d1, a, b, d3,
                        ' d2, h_c, B_c, A_c, then the steel mass.
                        Dim datas() As String = data.Split("^")
                        ' A line with fewer than nine fields, or with any non-numeric field among
                        ' the first nine, is skipped, and the next selected object is tried.
                        If Not AllNumeric(datas, 9) Then Continue For
                        Dim d1 As Decimal = CDec(CDbl(datas(0)))
                        Dim a As Decimal = CDec(CDbl(datas(1)))
                        Dim b As Decimal = CDec(CDbl(datas(2)))
                        Dim d3 As Decimal = CDec(CDbl(datas(3)))
                        ' v a n   k h u o n    :   2 .   ( a   +   b ) .d3
                        Dim d2 As Decimal = CDec(CDbl(datas(4)))
                        Dim h_c As Decimal = CDec(CDbl(datas(5)))
                        Dim B_c As Decimal = CDec(CDbl(datas(6)))
                        Dim A_c As Decimal = CDec(CDbl(datas(7)))
                        ' th e p
                        Dim mass_thep As Decimal = CDec(CDbl(datas(8)))
                        Dim dt_updated As New System.Data.DataTable
                        dt_updated.Columns.Add("column1")
                        dt_updated.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG ĐƠN")
                        dt_updated.Rows.Add(" ")
                        dt_updated.Rows.Add(" ")
                        dt_updated.Rows.Add("1. Bê tông lót móng đá 4x6 lót móng đá 4x6 mác 100# (m3)")
                        ' Lengths are stored in millimetres and divided by 1000 to get metres. For
                        ' example, a=1200, b=1000 and d1=100 give 1.4*1.2*0.1 = 0.168 m3, because
                        ' the lean layer extends d1 past each side.
                        dt_updated.Rows.Add(((a + 2 * d1) / 1000) & "*" & (b + 2 * d1) / 1000 & "*" & d1 / 1000 & " = " & Math.Round((((((a + 2 * d1) / 1000) * (b + 2 * d1) / 1000) * d1) / 1000), 3))
                        dt_updated.Rows.Add("2. Ván khuôn móng đơn (m2)")
                        dt_updated.Rows.Add("- Ván khuôn đế móng")
                        ' The formwork area is the base perimeter 2*(a+b) times the base height
                        ' d3.
                        dt_updated.Rows.Add(2 & "*(" & a / 1000 & "+" & b / 1000 & ")*" & d3 / 1000 & " = " & Math.Round((((2 * ((a / 1000) + (b / 1000))) * d3) / 1000), 3))
                        dt_updated.Rows.Add("- Ván khuôn cổ cột")
                        dt_updated.Rows.Add(2 & "*(" & B_c / 1000 & "+" & A_c / 1000 & ")*" & h_c / 1000 & " = " & Math.Round((((2 * ((B_c / 1000) + (A_c / 1000))) * h_c) / 1000), 3))
                        dt_updated.Rows.Add("3. Sản xuất và lắp dựng cốt thép móng đơn (kg)")
                        dt_updated.Rows.Add(Math.Round(mass_thep, 3) & " = " & Math.Round(mass_thep, 3))
                        dt_updated.Rows.Add("4. Bê tông móng đơn đá 1x2 mác xxx# (m3)")
                        dt_updated.Rows.Add("- Bê tông đế móng")
                        dt_updated.Rows.Add((a / 1000) & "*" & b / 1000 & "*" & d3 / 1000 & " = " & Math.Round(((((a / 1000) * b) / 1000) * d3) / 1000, 3))
                        dt_updated.Rows.Add("- Bê tông cánh móng")
                        ' This is the truncated-pyramid volume h/6*(A1 + (a+a')(b+b') + A2). Its
                        ' bottom is a×b and its top is the column neck enlarged by 0.1 m in each
                        ' direction.
                        dt_updated.Rows.Add("(" & d2 / 1000 & "/" & 6 & ")*(" & a / 1000 & "*" & b / 1000 & "+(" & a / 1000 & "+" & CType(B_c / 1000, Decimal) + 0.1 & ")*(" & b / 1000 & "+" & CType(A_c / 1000, Decimal) + 0.1 & ")+" & CType(B_c / 1000, Decimal) + 0.1 & "*" & CType(A_c / 1000, Decimal) + 0.1 & ") = " & Math.Round(((d2 / 1000) / 6) * ((((a / 1000) * b) / 1000) + ((a / 1000) + ((B_c / 1000) + 0.1)) * ((b / 1000) + ((A_c / 1000) + 0.1)) + ((B_c / 1000) + 0.1) * ((A_c / 1000) + 0.1)), 3))
                        dt_updated.Rows.Add("- Bê tông cổ cột")
                        dt_updated.Rows.Add((B_c / 1000) & "*" & A_c / 1000 & "*" & h_c / 1000 & " = " & Math.Round(((((B_c / 1000) * A_c) / 1000) * h_c) / 1000, 3))
                        ' Only the first qualifying line is reported, and any later selected
                        ' objects are ignored.
                        Return dt_updated
                    End If
                End If
            Next
        End Using

    End Function

    ''' <summary>
    ''' Only the first count entries are checked, so extra trailing fields do not cause a rejection.
    ''' </summary>
    Private Shared Function AllNumeric(values() As String, count As Integer) As Boolean
        If values Is Nothing OrElse values.Length < count Then Return False
        For i As Integer = 0 To count - 1
            If Not IsNumeric(values(i)) Then Return False
        Next
        Return True
    End Function

End Class

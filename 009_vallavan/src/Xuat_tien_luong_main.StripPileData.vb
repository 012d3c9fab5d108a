' Each function asks the user to pick objects in the active AutoCAD drawing and reads them in a
' transaction, looking for Line entities that carry extended data under a registered application
' name held in mdl_mongdon: one name for strip footings, another for pile footings. The text in
' that extended data is split on "^" into fixed-position numbers, and most of them are divided by
' 1000. The numbers become a one-column DataTable of Vietnamese section headings, each followed by
' a formula row written as "expression = result", with the result rounded to three decimals. The
' first matching line builds the table and returns it at once, so any later matching lines are
' never read. If nothing matches, each function returns its own implicit return value. On Error
' Resume Next makes any failing statement continue with the next one instead of raising.
Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

#Region "Item khoi luong Mong BANG"
    ''' <summary>
    ''' Expects at least 17 "^"-separated fields. Fields 10 and 17 (A10, A17) are not scaled; all
    ''' others are divided by 1000, so "1200" becomes 1.2. A10 acts as a count multiplier in rows 5
    ''' and 10, and A17 is printed unchanged as the steel weight.
    ''' </summary>
    Private Function Create_Data_MBANG(ByVal originData As String) As DataTable
        On Error Resume Next
        Dim data As DataTable
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ' GetSelection prompts the user interactively; its Value holds the picked objects.
        Dim ss As Autodesk.AutoCAD.EditorInput.SelectionSet = ed.GetSelection().Value
        ' An empty selection leaves the function with its default return value, so no table is
        ' produced.
        If ss.Count = 0 Then Exit Function

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        ' Every object is opened ForRead and the transaction is never committed, so the drawing is
        ' only read.
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            For Each item As Autodesk.AutoCAD.EditorInput.SelectedObject In ss
                Dim objTemp As Autodesk.AutoCAD.DatabaseServices.Entity = CType(tr.GetObject(item.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                ' Matches the exact runtime type name, so only entities whose type is exactly Line
                ' are examined.
                If objTemp.GetType().Name = "Line" Then
                    Dim line As Autodesk.AutoCAD.DatabaseServices.Line = CType(objTemp, Autodesk.AutoCAD.DatabaseServices.Line)
                    Dim objt As Autodesk.AutoCAD.DatabaseServices.DBObject = tr.GetObject(line.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    ' Returns only the extended data registered under this application name; lines
                    ' without it are skipped.
                    Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = objt.GetXDataForApplication(mdl_mongdon.XData_TL_MONGBANG)
                    If rb <> Nothing Then
                        Dim data_xd As String = ""
                        ' If the buffer holds several type-1000 (string) entries, the last one is
                        ' kept.
                        For Each tv As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb
                            If tv.TypeCode = 1000 Then
                                data_xd = CType(tv.Value, String)
                            End If
                        Next
                        ' Field order is positional: index 0 is A1, index 1 is A2, and so on.
                        Dim strArr() As String = data_xd.Split("^")
                        ' The string is converted implicitly to a number, which follows the
                        ' current culture's decimal separator, and is then divided before being
                        ' stored as Decimal.
                        Dim A1 As Decimal = strArr(0) / 1000
                        Dim A2 As Decimal = strArr(1) / 1000
                        Dim A3 As Decimal = strArr(2) / 1000
                        Dim A4 As Decimal = strArr(3) / 1000
                        Dim A5 As Decimal = strArr(4) / 1000
                        Dim A6 As Decimal = strArr(5) / 1000
                        Dim A7 As Decimal = strArr(6) / 1000
                        Dim A8 As Decimal = strArr(7) / 1000
                        Dim A9 As Decimal = strArr(8) / 1000
                        Dim A10 As Decimal = CDbl(strArr(9))
                        Dim A11 As Decimal = strArr(10) / 1000
                        Dim A12 As Decimal = strArr(11) / 1000
                        Dim A13 As Decimal = strArr(12) / 1000
                        Dim A14 As Decimal = strArr(13) / 1000
                        Dim A15 As Decimal = strArr(14) / 1000
                        Dim A16 As Decimal = strArr(15) / 1000
                        Dim A17 As Decimal = CDbl(strArr(16))

                        ' Multiplying by the Double 0.1 turns the expression into Double. Example:
                        ' A1=1.2, A2=0.3, A3=0.3, A4=1.5 gives 1.8*1.5*0.1 = 0.27.
                        Dim row_1 As String = "(" & A2 & "+" & A1 & "+" & A3 & ")*" & A4 & "*" & 0.1 & " = " & Math.Round(CDbl((A2 + A1 + A3) * A4 * 0.1), 3)
                        ' Twice the sum of the four lengths, times 0.1 as the height.
                        Dim row_2 As String = 2 & "*(" & A2 & "+" & A1 & "+" & A3 & "+" & A4 & ")*" & 0.1 & " = " & Math.Round(2 * (A2 + A1 + A3 + A4) * 0.1, 3)
                        Dim row_3 As String = 2 & "*(" & A2 & "+" & A1 & "+" & A3 & "+" & A4 & ")*" & A6 & " = " & Math.Round(2 * (A2 + A1 + A3 + A4) * A6, 3)
                        ' A11 is split into two halves around A1, and the height is A8-A6-A7.
                        ' Example: A8=1.5, A6=0.3, A7=0.4 gives a height of 0.8.
                        Dim row_4 As String = 2 & "*(" & (A11 / 2) & "+" & A1 & "+" & (A11 / 2) & "+" & A9 & ")*" & (A8 - A6 - A7) & " = " & Math.Round(2 * (A11 / 2 + A1 + A11 / 2 + A9) * (A8 - A6 - A7), 3)
                        ' A10, left unscaled, multiplies the perimeter area 2*(A11+A12)*A13.
                        Dim row_5 As String = A10 & "*" & 2 & "*(" & A11 & "+" & A12 & ")*" & A13 & " = " & Math.Round(A10 * 2 * (A11 + A12) * A13, 3)
                        Dim row_6 As String = 2 & "*(" & A14 & "+" & A15 & ")*" & A16 & " = " & Math.Round(2 * (A14 + A15) * A16, 3)
                        Dim row_7 As String = "(" & A2 & "+" & A1 & "+" & A3 & ")*" & A4 & "*" & A6 & " = " & Math.Round((A2 + A1 + A3) * A4 * A6, 3)
                        ' Uses the form h/6*(B*L1 + (B+b)*(L1+L2) + b*L2), with h=A7, B=A4, b=A9,
                        ' L1=A2+A1+A3 and L2=A11+A1. The printed text lists the terms of L1+L2 one
                        ' by one, while the computed value uses the same sums.
                        Dim row_8 As String = A7 & "/" & 6 & "*(" & A4 & "*(" & A2 & "+" & A1 & "+" & A3 & ")+(" & A4 & "+" & A9 & ")*(" & A2 & "+" & A1 & "+" & A3 & "+" & A11 & "+" & A1 & ")+" & A9 & "*" & (A11 + A1) & ") = " & Math.Round(A7 / 6 * (A4 * (A2 + A1 + A3) + (A4 + A9) * (A2 + A1 + A3 + A11 + A1) + A9 * (A11 + A1)), 3)
                        ' Volume of the section above the sloped part: the same A11/2 halves,
                        ' times A9, times the height A8-A6-A7.
                        Dim row_9 As String = "(" & (A11 / 2) & "+" & A1 & "+" & (A11 / 2) & ")*" & A9 & "*" & (A8 - A6 - A7) & " = " & Math.Round((A11 / 2 + A1 + A11 / 2) * A9 * (A8 - A6 - A7), 3)
                        Dim row_10 As String = A10 & "*" & A11 & "*" & A12 & "*" & A13 & " = " & Math.Round(A10 * A11 * A12 * A13, 3)
                        Dim row_11 As String = A14 & "*" & A15 & "*" & A16 & " = " & Math.Round(A14 * A15 * A16, 3)

                        ' The table is built fresh for the first line that matches; the heading
                        ' and two blank rows come before the item sections.
                        data = New DataTable
                        data.Columns.Add("column1")
                        data.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG BĂNG")
                        data.Rows.Add(" ")
                        data.Rows.Add(" ")
                        data.Rows.Add("1. Bê tông lót móng đá 4x6 lót móng đá 4x6 mác ...# (m3)")
                        data.Rows.Add(row_1)
                        data.Rows.Add("2. Ván khuôn móng băng (m2)")
                        data.Rows.Add("- Ván khuôn Lót")
                        data.Rows.Add(row_2)
                        data.Rows.Add("- Ván khuôn đế móng")
                        data.Rows.Add(row_3)
                        data.Rows.Add("- Ván khuôn cánh móng")
                        data.Rows.Add(row_4)
                        data.Rows.Add("- Ván khuôn cổ cột")
                        data.Rows.Add(row_5)
                        data.Rows.Add("- Ván khuôn giằng móng")
                        data.Rows.Add(row_6)
                        data.Rows.Add("3. Sản xuất và lắp dựng cốt thép móng băng (kg)")
                        ' The unscaled A17 is added as a bare number row, with no formula.
                        data.Rows.Add(A17)
                        data.Rows.Add("4. Bê tông móng cọc đá 1x2 mác xxx# (m3)")
                        data.Rows.Add("- Bê tông đế móng")
                        data.Rows.Add(row_7)
                        data.Rows.Add("- Bê tông cánh móng")
                        data.Rows.Add(row_8)
                        data.Rows.Add("- Bê tông dầm móng")
                        data.Rows.Add(row_9)
                        data.Rows.Add("- Bê tông cổ cột móng")
                        data.Rows.Add(row_10)
                        data.Rows.Add("- Bê tông giằng móng")
                        data.Rows.Add(row_11)
                        ' Returning here ends the loop, so later lines in the selection are never
                        ' read.
                        Return data
                    End If
                End If
            Next
        End Using
        ' Assigning nothing to the function name means this returns the default DataTable value
        ' when no selected line carries the extended data.
        Return Create_Data_MBANG
    End Function
#End Region
#Region "Item khoi luong Mong COC"
    ''' <summary>
    ''' Same selection and extended-data flow as Create_Data_MBANG, but under a different
    ''' application name and with 9 fields. Only A9 is unscaled and is printed as the steel weight.
    ''' </summary>
    Private Function Create_Data_COC(ByVal originData As String) As DataTable
        On Error Resume Next
        Dim data As DataTable
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim ss As Autodesk.AutoCAD.EditorInput.SelectionSet = ed.GetSelection().Value
        If ss.Count = 0 Then Exit Function

        Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction
            For Each item As Autodesk.AutoCAD.EditorInput.SelectedObject In ss
                Dim objTemp As Autodesk.AutoCAD.DatabaseServices.Entity = CType(tr.GetObject(item.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
                If objTemp.GetType().Name = "Line" Then
                    Dim line As Autodesk.AutoCAD.DatabaseServices.Line = CType(objTemp, Autodesk.AutoCAD.DatabaseServices.Line)
                    Dim objt As Autodesk.AutoCAD.DatabaseServices.DBObject = tr.GetObject(line.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                    Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = objt.GetXDataForApplication(mdl_mongdon.XData_MONGCOC)
                    If rb <> Nothing Then
                        Dim data_xd As String = ""
                        For Each tv As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb
                            If tv.TypeCode = 1000 Then
                                data_xd = CType(tv.Value, String)
                            End If
                        Next
                        ' Indices 0 to 7 are divided by 1000 into A1 to A8; index 8 is read as is.
                        Dim strArr() As String = data_xd.Split("^")
                        Dim A1 As Decimal = strArr(0) / 1000
                        Dim A2 As Decimal = strArr(1) / 1000
                        Dim A3 As Decimal = strArr(2) / 1000
                        Dim A4 As Decimal = strArr(3) / 1000
                        Dim A5 As Decimal = strArr(4) / 1000
                        Dim A6 As Decimal = strArr(5) / 1000
                        Dim A7 As Decimal = strArr(6) / 1000
                        Dim A8 As Decimal = strArr(7) / 1000
                        Dim A9 As Decimal = CDbl(strArr(8))

                        data = New DataTable
                        data.Columns.Add("column1")
                        data.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN MÓNG CỌC")
                        data.Rows.Add(" ")
                        data.Rows.Add(" ")
                        data.Rows.Add("1. Bê tông lót móng cọc đá 4x6 lót móng đá 4x6 mác 100# (m3)")
                        ' Each plan dimension is widened by 0.2 before use. Example: A1=1.0,
                        ' A2=1.2 gives 1.2*1.4*0.1 = 0.168.
                        data.Rows.Add((Convert.ToDouble(A1) + 0.2) & "*" & (Convert.ToDouble(A2) + 0.2) & "*" & 0.1 & " = " & Math.Round(CDbl((A1 + 0.2) * (A2 + 0.2) * 0.1), 3))
                        data.Rows.Add("2. Ván khuôn móng cọc (m2)")
                        data.Rows.Add("- Ván khuôn móng")
                        ' Side area of the footing: its perimeter 2*(A1+A2) times the height A3.
                        data.Rows.Add(2 & "*(" & A1 & "+" & A2 & ")*" & A3 & " = " & Math.Round(2 * (A1 + A2) * A3, 3))
                        data.Rows.Add("- Ván khuôn cổ cột")
                        data.Rows.Add(2 & "*(" & A6 & "+" & A7 & ")*" & A8 & " = " & Math.Round(2 * (A6 + A7) * A8, 3))
                        data.Rows.Add("3. Sản xuất và lắp dựng cốt thép móng cọc (kg)")
                        ' Shows the rounded A9 on both sides of the equals sign, so this row has
                        ' the same layout as the formula rows.
                        data.Rows.Add(Math.Round(A9, 3) & " = " & Math.Round(A9, 3))
                        data.Rows.Add("4. Bê tông móng cọc đá 1x2 mác xxx# (m3)")
                        data.Rows.Add("- Bê tông móng")
                        ' Subtracts the A4*A5 area from the A1*A2 plan area before multiplying by
                        ' A3. Example: (1.0*1.2 - 0.3*0.4)*0.5 = 0.54.
                        data.Rows.Add("((" & A1 & "*" & A2 & ")-(" & A4 & "*" & A5 & "))*" & A3 & " = " & Math.Round((A1 * A2 - A4 * A5) * A3, 3))
                        data.Rows.Add("- Bê tông cổ cột")
                        data.Rows.Add(A6 & "*" & A7 & "*" & A8 & " = " & Math.Round(A6 * A7 * A8, 3))
                        Return data
                    End If
                End If
            Next
        End Using
        ' Gives the default value when no line matched, as in the strip-footing function.
        Return Create_Data_COC
    End Function
#End Region
End Class

' When the form loads, it asks the user to select objects in the active AutoCAD drawing and reads
' a caret-separated dimension string stored as extended data on each selected Line. For each such
' line it copies a template workbook to a path the user picks. It then writes formulas and rounded
' results into the first worksheet through late-bound Excel automation, using Set_Range_Value to
' address each cell. The thread culture is set to en-US around the Excel writes and restored after
' the workbook is saved. The picture click handlers open fixed links.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Public Class excel_mongdon


    Sub Set_Range_Value(ByVal tSheet As Object,
                        ByVal Column_Label As String,
                        ByVal Row_Num As Integer,
                        ByVal tValue As Object)

        ' Joins the column letter and row number into an A1-style address, for example "B" and 6
        ' give "B6".
        Column_Label = Column_Label + CStr(Row_Num)
        tSheet.Range(Column_Label).Value() = tValue
    End Sub

    '-----Hàm thiết lập một ô trong Excel


    Private Sub excel_mongdon_Load(sender As Object, e As EventArgs) Handles Me.Load  ' Load form

        ' With this in force, a failing statement falls through to the next one, so the copy step
        ' below reads Err.Number to decide whether to stop.
        On Error Resume Next
        Dim dwgdb As Database = Application.DocumentManager.MdiActiveDocument.Database
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim res As PromptSelectionResult = ed.GetSelection()
        Dim ss As SelectionSet = res.Value
        Dim so As SelectedObject

        ' An empty selection ends the load without opening a transaction or Excel.
        If ss.Count = 0 Then
            Exit Sub
        End If

        Using tx As Transaction = dwgdb.TransactionManager.StartTransaction()
            For Each so In ss
                Dim objt As Entity = tx.GetObject(so.ObjectId, OpenMode.ForRead)
                ' Compares the exact runtime class name, so only plain Line entities are processed
                ' and all other selected objects are skipped.
                If objt.GetType.Name = "Line" Then
                    Dim objtLine As Line = objt
                    Dim dbObj As DBObject = tx.GetObject(objtLine.ObjectId, OpenMode.ForRead)
                    ' Returns Nothing when the line has no extended data under that application
                    ' name, and such lines are skipped.
                    Dim rb As ResultBuffer = dbObj.GetXDataForApplication(XData_mongdon)
                    If rb IsNot Nothing Then
                        Dim mStr As String = ""
                        Dim arrData As String()
                        Dim B1, D1, H1, A1, B11, B12, T1, H11, diennuocduc As Decimal
                        Dim tv As TypedValue
                        ' If several string (code 1000) entries exist, the last one wins.
                        For Each tv In rb
                            If tv.TypeCode = 1000 Then
                                mStr = tv.Value
                            End If
                        Next
                        ' At least nine fields are expected. Field 3 is H11 and field 4 is A1, so
                        ' the order does not follow the variable list.
                        arrData = mStr.Split("^")
                        ' Parsed under the culture that is current before the en-US switch below.
                        B1 = CDbl(arrData(0))
                        D1 = CDbl(arrData(1))
                        H1 = CDbl(arrData(2))
                        A1 = CDbl(arrData(4))
                        B11 = CDbl(arrData(5))
                        B12 = CDbl(arrData(6))
                        T1 = CDbl(arrData(7))
                        H11 = CDbl(arrData(3))
                        diennuocduc = CDbl(arrData(8))

                        Dim fileCopy As String = Return_App_Path() & "Data\TL_MD.xls"
                        Dim saveDialog As New SaveFileDialog        'Tạo hộp thoại SaveFileDialog
                        With saveDialog                                          'Thay đổi các thuộc tính của saveDialog
                            .Title = "Chọn nơi lưu..."
                            .Filter = "Tập tin Excel (*.xls)|*.xls" ' Đuôi file mở rộng
                            ' Cancelling exits before any file is copied or Excel is started.
                            If .ShowDialog() = System.Windows.Forms.DialogResult.Cancel Then
                                Exit Sub
                            End If
                        End With
                        ' Clearing first means Err.Number reflects only the copy. The True
                        ' argument overwrites an existing file.
                        Err.Clear()
                        File.Copy(fileCopy, saveDialog.FileName, True)
                        If Err.Number <> 0 Then
                            MsgBox(Err.Description, MsgBoxStyle.Critical)
                            Exit Sub
                        End If

                        'Tạo đối điều khiển với file excel
                        Dim oldCI As CultureInfo = Thread.CurrentThread.CurrentCulture
                        ' Decimal values joined into text with & follow the current culture, so
                        ' en-US keeps a period as the decimal separator in the cell strings.
                        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")

                        Dim oExcel As Object = CreateObject("Excel.Application")
                        Dim oBooks As Object    ' Khai báo đối tượng Workbooks
                        oBooks = oExcel.Workbooks.Open(saveDialog.FileName)
                        Dim oSheet As Object        ' Đối tượng Sheet
                        oSheet = oBooks.Worksheets(1) ' Sheet làm việc

                        ' Writes the expression and its result as text. For example B1=100,
                        ' D1=300, H1=400 gives "0.5*0.6*0.1 = 0.03". D5 gets the same product as a
                        ' number.
                        Set_Range_Value(oSheet, "B", 6, "" & (D1 + 2 * B1) / 1000 & "*" & (H1 + 2 * B1) / 1000 & "*" & B1 / 1000 & " = " & Math.Round(((D1 + 2 * B1) / 1000 * (H1 + 2 * B1) / 1000 * B1 / 1000), 3) & "")
                        Set_Range_Value(oSheet, "D", 5, Math.Round(((D1 + 2 * B1) / 1000 * (H1 + 2 * B1) / 1000 * B1 / 1000), 3))
                        ' Perimeter times height in metres. For example D1=300, H1=400, H11=500
                        ' gives 2*(0.3+0.4)*0.5 = 0.7.
                        Set_Range_Value(oSheet, "B", 9, "" & 2 & "*(" & D1 / 1000 & "+" & H1 / 1000 & ")*" & H11 / 1000 & " = " & Math.Round(2 * (D1 / 1000 + H1 / 1000) * H11 / 1000, 3) & "")
                        Set_Range_Value(oSheet, "B", 11, "" & 2 & "*(" & B12 / 1000 & "+" & T1 / 1000 & ")*" & B11 / 1000 & " = " & Math.Round(2 * (B12 / 1000 + T1 / 1000) * B11 / 1000, 3) & "")
                        ' D7 is the sum of the two results written to B9 and B11.
                        Set_Range_Value(oSheet, "D", 7, Math.Round(2 * (D1 / 1000 + H1 / 1000) * H11 / 1000 + 2 * (B12 / 1000 + T1 / 1000) * B11 / 1000, 3))
                        Set_Range_Value(oSheet, "B", 16, "" & D1 / 1000 & "*" & H1 / 1000 & "*" & H11 / 1000 & " = " & Math.Round(D1 / 1000 * H1 / 1000 * H11 / 1000, 3) & "")
                        Set_Range_Value(oSheet, "B", 20, "" & B12 / 1000 & "*" & T1 / 1000 & "*" & B11 / 1000 & " = " & Math.Round(B12 / 1000 * T1 / 1000 * B11 / 1000, 3) & "")
                        ' Because & binds more loosely than +, B12 / 1000 + 0.1 is evaluated
                        ' first. So B12=200 prints as 0.3 rather than as two joined numbers.
                        Set_Range_Value(oSheet, "B", 18, "" & "(" & A1 / 1000 & "/6)*(" & D1 / 1000 & "*" & H1 / 1000 & "+" & "(" & D1 / 1000 & "+" & B12 / 1000 + 0.1 & ")*(" & H1 / 1000 & "+" & T1 / 1000 + 0.1 & ")+" & B12 / 1000 + 0.1 & "*" & T1 / 1000 + 0.1 & ") = " & Math.Round(((A1 / 1000) / 6) * (D1 / 1000 * H1 / 1000 + (D1 / 1000 + B12 / 1000 + 0.1) * (H1 / 1000 + T1 / 1000 + 0.1) + (B12 / 1000 + 0.1) * (T1 / 1000 + 0.1)), 3) & "")
                        ' D14 repeats the three results from B16, B20 and B18 and adds them, then
                        ' rounds the total once.
                        Set_Range_Value(oSheet, "D", 14, Math.Round(D1 / 1000 * H1 / 1000 * H11 / 1000 + B12 / 1000 * T1 / 1000 * B11 / 1000 + (A1 / 1000) / 6 * (D1 / 1000 * H1 / 1000 + (D1 / 1000 + B12 / 1000 + 0.1) * (H1 / 1000 + T1 / 1000 + 0.1) + (B12 / 1000 + 0.1) * (T1 / 1000 + 0.1)), 3))
                        ' The ninth field is written both as a "value = value" text and as a
                        ' number in D22.
                        Set_Range_Value(oSheet, "B", 13, Math.Round(diennuocduc, 3) & " = " & Math.Round(diennuocduc, 3))
                        Set_Range_Value(oSheet, "D", 22, Math.Round(diennuocduc, 3))

                        ' Saves to the copied file, then closes Excel so no hidden instance stays
                        ' open.
                        oBooks.Save()
                        oBooks.Close()
                        oExcel.Quit()


                        ' Restores the culture captured before the Excel writes.
                        Thread.CurrentThread.CurrentCulture = oldCI
                        Me.Close()
                    End If

                End If
            Next
        End Using
    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Opens the address held in link_WB with the system's default handler. The three handlers
        ' below do the same with their own variables.
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub
End Class

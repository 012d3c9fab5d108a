' Exports quantities to Excel for a line chosen in the drawing. On load, the form asks the user
' for a selection, reads the string XData attached to each selected line, and parses nine
' caret-separated values from it. It then copies an .xls template to a path the user chooses and
' writes formula text and rounded results into fixed cells through late-bound Excel automation.
' The picture boxes open the addresses held in the link fields when clicked. They grow while
' hovered and are restored through one shared saved size.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput

Public Class excel_coc

    ''' <summary>
    ''' Builds an A1-style reference by appending the row number to the column letters, so "B" and 6
    ''' give "B6". The sheet is late-bound, so a bad reference fails only at run time.
    ''' </summary>
    Public Sub Set_Range_Value(ByVal tSheet As Object, ByVal Column_Label As String, ByVal Row_Num As Integer, ByVal tValue As Object)
        Dim cell_ref As String
        cell_ref = Column_Label & CStr(Row_Num)
        tSheet.Range(cell_ref).Value = tValue
    End Sub

    Private Sub excel_coc_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' From here on a failing statement is skipped rather than raised. The Err check around the
        ' file copy is the only explicit error handling.
        On Error Resume Next
        Dim Editor As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        Dim pr As PromptSelectionResult = Editor.GetSelection()
        If pr.Status <> PromptStatus.OK Then
            Exit Sub
        End If

        Dim sss As SelectionSet = pr.Value
        If sss.Count = 0 Then
            Exit Sub
        End If

        Dim acCurDb As Database
        acCurDb = Application.DocumentManager.MdiActiveDocument.Database

        ' Bắt đầu giao dịch
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()

            For Each item As SelectedObject In sss
                Dim entity As Entity = acTrans.GetObject(item.ObjectId, OpenMode.ForRead)
                ' Compares the exact runtime type name, so only objects whose class is exactly
                ' Line pass this test.
                If entity.GetType().Name = "Line" Then
                    Dim mn1 As Line = entity
                            Dim ent As DBObject = acTrans.GetObject(mn1.ObjectId, OpenMode.ForRead)
                            Dim xdatas As ResultBuffer = ent.GetXDataForApplication(mdl_mongdon.XData_MONGCOC)
                            If xdatas IsNot Nothing Then
                                Dim makeBlock1 As String = ""
                                ' If several string (1000) entries exist, the last one overwrites
                                ' the earlier ones.
                                For Each rb As TypedValue In xdatas
                                    If rb.TypeCode = 1000 Then
                                        makeBlock1 = rb.Value
                                    End If
                                Next

                                Dim all_xd As String() = makeBlock1.Split("^")
                                ' Nine fields are needed because indexes 0 to 8 are read below.
                                ' Shorter data skips to the next selected object.
                                If all_xd.Length < 9 Then
                                    Continue For
                                End If

                                ' Phục hồi dữ liệu
                                Dim dcs As Decimal = CDbl(all_xd(0)) / 1000
                                Dim rgs As Decimal = CDbl(all_xd(1)) / 1000
                                Dim dks As Decimal = CDbl(all_xd(2)) / 1000
                                Dim dktr As Decimal = CDbl(all_xd(3)) / 1000
                                Dim rgtr As Decimal = CDbl(all_xd(4)) / 1000
                                Dim dkmdt As Decimal = CDbl(all_xd(5)) / 1000
                                Dim rgmdt As Decimal = CDbl(all_xd(6)) / 1000
                                Dim cmdt As Decimal = CDbl(all_xd(7)) / 1000
                                Dim smdt As Decimal = CDbl(all_xd(8))



                                Dim dirString As String = molFunc.Return_App_Path()
                                ' The concatenation adds no separator, so the returned folder must
                                ' already end with one.
                                Dim path2 As String = dirString & "Data\TL_MC.xls"


                                Dim fDialog As New System.Windows.Forms.SaveFileDialog

                                With fDialog
                                    .Title = "Chọn nơi lưu..."
                                    .Filter = "Tập tin Excel (*.xls)|*.xls"
                                    If .ShowDialog = Windows.Forms.DialogResult.Cancel Then
                                        Exit Sub
                                    End If

                                End With

                                ' Clears any earlier error so that Err.Number afterwards reflects
                                ' only the copy. Passing True lets the copy overwrite an existing
                                ' file at the chosen path.
                                Err.Clear()
                                System.IO.File.Copy(path2, fDialog.FileName, True)
                                If Err.Number <> 0 Then
                                    MsgBox(Err.Description, MsgBoxStyle.Critical)
                                    Exit Sub
                                End If
                                ' Save the current culture info object.
                                Dim ci As Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture

                                ' Create a new culture.
                                System.Threading.Thread.CurrentThread.CurrentCulture = New _
                                        Globalization.CultureInfo("en-US")
                                ' The culture has already been switched to en-US, so the numbers
                                ' concatenated into the cell text below use a dot decimal
                                ' separator.
                                Dim ObjExcel = CreateObject("Excel.Application")
                                Dim ObjWb = ObjExcel.Workbooks.Open(fDialog.FileName)
                                Dim ObjSheet = ObjWb.Worksheets(1)


                                ' Each side is widened by 0.2 and multiplied by 0.1. For dcs = 1
                                ' and rgs = 1 this writes "1.2*1.2*0.1 = 0.144" to B6 and 0.144 to
                                ' D5.
                                Set_Range_Value(ObjSheet, "B", 6, (dcs + 0.2) & "*" & (rgs + 0.2) & "*" & 0.1 & " = " & Math.Round((dcs + 0.2) * (rgs + 0.2) * 0.1, 3))
                                Set_Range_Value(ObjSheet, "D", 5, Math.Round((dcs + 0.2) * (rgs + 0.2) * 0.1, 3))

                                ' Perimeter times dks. For dcs = 1.2, rgs = 1 and dks = 0.5 this
                                ' gives 2*(2.2)*0.5 = 2.2.
                                Set_Range_Value(ObjSheet, "B", 9, 2 & "*(" & dcs & "+" & rgs & ")*" & dks & " = " & Math.Round(2 * (dcs + rgs) * dks, 3))

                                Set_Range_Value(ObjSheet, "B", 11, 2 & "*(" & dkmdt & "+" & rgmdt & ")*" & cmdt & " = " & Math.Round(2 * (dkmdt + rgmdt) * cmdt, 3))
                                ' D7 holds the sum of the two perimeter products written to B9 and
                                ' B11.
                                Set_Range_Value(ObjSheet, "D", 7, Math.Round((2 * (dcs + rgs) * dks) + (2 * (dkmdt + rgmdt) * cmdt), 3))

                                ' The inner rectangle dktr by rgtr is subtracted from the outer
                                ' one before multiplying by dks. For 1*1 minus 0.5*0.5 with dks
                                ' 0.5 this gives 0.375.
                                Set_Range_Value(ObjSheet, "B", 16, "((" & dcs & "*" & rgs & ")-(" & dktr & "*" & rgtr & "))*" & dks & " = " & Math.Round(((dcs * rgs) - (dktr * rgtr)) * dks, 3))

                                Set_Range_Value(ObjSheet, "B", 18, dkmdt & "*" & rgmdt & "*" & cmdt & " = " & Math.Round(dkmdt * rgmdt * cmdt, 3))
                                ' D14 holds the sum of the B16 and B18 volumes.
                                Set_Range_Value(ObjSheet, "D", 14, Math.Round(((dcs * rgs) - (dktr * rgtr)) * dks + (dkmdt * rgmdt * cmdt), 3))


                                ' Field 8 was not scaled, so it is only rounded to three places.
                                Set_Range_Value(ObjSheet, "B", 13, Math.Round(smdt, 3) & " = " & Math.Round(smdt, 3))
                                Set_Range_Value(ObjSheet, "D", 12, Math.Round(smdt, 3))

                                ' The workbook is saved in place at the copied path, then Excel is
                                ' quit and the references are dropped before the original culture
                                ' is restored.
                                ObjWb.Save()
                                ObjWb.Close()
                                ObjExcel.Quit()
                                ObjSheet = Nothing
                                ObjWb = Nothing
                                ObjExcel = Nothing
                                System.Threading.Thread.CurrentThread.CurrentCulture = ci


                                ' The form closes once one workbook has been written.
                                Me.Close()


                            End If


                End If
            Next


        End Using
    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Passes the link field to the shell, which opens it with the default handler for that
        ' kind of target.
        System.Diagnostics.Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(link_YTB)
    End Sub
    ''' <summary>
    ''' Shared by all four picture boxes. This works because each MouseEnter stores the size of the
    ''' box it enlarges before that box's MouseLeave restores it.
    ''' </summary>
    Private initialSize As System.Drawing.Size

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Grows the box by 10 percent in each dimension, so 50 by 40 becomes 55 by 44. The Double
        ' products are converted to Integer for the Size.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize

    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

End Class

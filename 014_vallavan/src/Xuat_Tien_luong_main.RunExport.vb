Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.mdl_mongdon
Imports sxcad.myFunctions
Imports sxcad.myModuls.Core
Imports System.IO

Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

#Region "Ko xem"

    ''' <summary>
    ''' Dispatches on the element radio button first and on the output radio button second; when no
    ''' element button is checked, only the final message is shown.
    ''' </summary>
    Private Sub btn_thuc_hien_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_thuc_hien.Click
        ' Saving first means the chosen options are stored even when a branch later exits early,
        ' for example on an empty selection or a cancelled save dialog.
        RegistryHelper_lanhto.SaveAllSettings("sxCAD\xuat_tien_luong", Me)
        If rdo_mong_coc.Checked = True Then
            If Xuat_excel.Checked = True Then
                ' From here on, a runtime error moves on to the next statement instead of leaving
                ' the handler. The error stays in Err and is checked only after the workbook is
                ' saved, so the culture restore below still runs when a field or an Excel call
                ' fails.
                On Error Resume Next
                Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                ' The user picks objects; only Line entities that carry the XData read below are
                ' exported, and all other objects are skipped.
                Dim rs As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ed.GetSelection()
                Dim ss As Autodesk.AutoCAD.EditorInput.SelectionSet = rs.Value
                ' An empty selection ends the handler before any transaction is started or any
                ' file is touched.
                If ss.Count = 0 Then Exit Sub
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                ' The transaction only reads, and leaving the Using block disposes it without a
                ' Commit, so the drawing is not changed.
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    ' Each matching line runs the whole export on its own, with its own save
                    ' dialog and workbook.
                    For Each obj As Autodesk.AutoCAD.EditorInput.SelectedObject In ss
                        Dim em As Entity = CType(tr.GetObject(obj.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
                        ' The test compares the runtime type name, so only entities whose class is
                        ' exactly Line pass.
                        If em.GetType().Name = "Line" Then
                            Dim mline As Line = CType(em, Line)
                            Dim objs As DBObject = tr.GetObject(mline.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            ' Returns Nothing when the line has no XData under this application
                            ' name, and such lines are skipped.
                            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = objs.GetXDataForApplication(mdl_mongdon.XData_MONGCOC)
                            If rb IsNot Nothing Then
                                ' Clears errors left over from earlier statements or entities, so
                                ' the check after saving reports only this entity's export.
                                Err.Clear()
                                Dim the As String = ""
                                ' When the XData holds several ASCII strings the last one wins;
                                ' with none, the string stays empty and the field reads below
                                ' fail.
                                For Each ix As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb
                                    If ix.TypeCode = Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString Then
                                        the = ix.Value
                                    End If
                                Next
                                ' Nine fields in a fixed order. The first eight are divided by
                                ' 1000, so a stored 400 becomes 0.4, while the ninth, L3, is used
                                ' as stored. CDbl parses with the user's culture because the
                                ' switch to en-US comes later. A missing field raises an error
                                ' that is skipped, which leaves that value at zero, and the error
                                ' is reported at the end.
                                Dim split As String() = the.Split("^")
                                Dim Phi As Decimal = CDbl(split(0)) / 1000
                                Dim H_mong As Decimal = CDbl(split(1)) / 1000
                                Dim L As Decimal = CDbl(split(2)) / 1000
                                Dim L1 As Decimal = CDbl(split(3)) / 1000
                                Dim L2 As Decimal = CDbl(split(4)) / 1000
                                Dim H_dam As Decimal = CDbl(split(5)) / 1000
                                Dim H1 As Decimal = CDbl(split(6)) / 1000
                                Dim HH1 As Decimal = CDbl(split(7)) / 1000
                                Dim L3 As Decimal = CDbl(split(8))
                                ' The template lives under Data in the application folder. It is
                                ' copied rather than opened in place, so every export starts from
                                ' the unchanged template.
                                Dim path_TL As String = molFunc.Return_App_Path() + "Data\TL_MC.xls"
                                Dim sf As New SaveFileDialog()
                                With sf
                                    .Title = "Chọn nơi lưu..."
                                    .Filter = "Tập tin Excel (*.xls)|*.xls"
                                    ' Cancelling ends the whole handler, not just this entity, so
                                    ' any remaining selected lines are not exported.
                                    If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                                End With
                                ' Overwrite is True, so an existing file at the chosen path is
                                ' replaced by a fresh copy of the template.
                                System.IO.File.Copy(path_TL, sf.FileName, True)
                                ' The previous culture is kept so it can be restored after Excel
                                ' closes. Under en-US, the Decimal-to-text joins below write a
                                ' period as the decimal separator in the formula strings.
                                Dim importText As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                                Dim app As Object
                                Dim xlWorkBook As Object
                                ' Excel is driven through Object with late binding, so no interop
                                ' reference is needed and every member call is resolved at run
                                ' time.
                                app = CreateObject("Excel.Application")
                                ' Opens the copy the user chose, not the template in the Data
                                ' folder.
                                xlWorkBook = app.Workbooks.Open(sf.FileName)
                                Dim xlWorkSheet As Object
                                ' Only the first worksheet of the copied template is filled.
                                xlWorkSheet = xlWorkBook.Worksheets(1)
                                ' Each B cell receives the calculation as text in the form 'a*b*c
                                ' = result', and the matching D cell receives the rounded number.
                                ' Here a 0.2 margin is added to Phi and to H_mong, and the height
                                ' is 0.1: with Phi 0.4 and H_mong 0.6 the text is 0.6*0.8*0.1 =
                                ' 0.048.
                                Set_Range_Value(xlWorkSheet, "B", 6, CDbl(Phi + 0.2) & "*" & CDbl(H_mong + 0.2) & "*" & 0.1 & " = " & Math.Round(((CDbl(Phi) + 0.2) * (CDbl(H_mong) + 0.2) * 0.1), 3))
                                Set_Range_Value(xlWorkSheet, "D", 5, Math.Round(((CDbl(Phi) + 0.2) * (CDbl(H_mong) + 0.2) * 0.1), 3))
                                ' Perimeter 2*(Phi+H_mong) times L. With Phi 0.4, H_mong 0.6 and L
                                ' 1.5 this gives 2*(0.4+0.6)*1.5 = 3.
                                Set_Range_Value(xlWorkSheet, "B", 9, 2 & "*" & "(" & Phi & "+" & H_mong & ")" & "*" & L & " = " & Math.Round(2 * (Phi + H_mong) * L, 3))
                                Set_Range_Value(xlWorkSheet, "B", 11, 2 & "*" & "(" & H_dam & "+" & H1 & ")" & "*" & HH1 & " = " & Math.Round(2 * (H_dam + H1) * HH1, 3))
                                ' D7 rounds the unrounded sum of the B9 and B11 terms, so it can
                                ' differ by 0.001 from adding the two rounded values shown in
                                ' those cells.
                                Set_Range_Value(xlWorkSheet, "D", 7, Math.Round((2 * (Phi + H_mong) * L) + (2 * (H_dam + H1) * HH1), 3))
                                ' The Phi*H_mong section less the L1*L2 area, times L. D14 adds
                                ' this to the H_dam*H1*HH1 block written to B18.
                                Set_Range_Value(xlWorkSheet, "B", 16, "((" & Phi & "*" & H_mong & ")" & "-" & "(" & L1 & "*" & L2 & "))*" & L & " = " & Math.Round(((Phi * H_mong) - (L1 * L2)) * L, 3))
                                Set_Range_Value(xlWorkSheet, "B", 18, H_dam & "*" & H1 & "*" & HH1 & " = " & Math.Round(H_dam * H1 * HH1, 3))
                                Set_Range_Value(xlWorkSheet, "D", 14, Math.Round((((Phi * H_mong) - (L1 * L2)) * L) + (H_dam * H1 * HH1), 3))
                                ' L3 is not scaled; it is written as stored, rounded to three
                                ' places, both as text and as a number.
                                Set_Range_Value(xlWorkSheet, "B", 13, Math.Round(L3, 3) & " = " & Math.Round(L3, 3))
                                Set_Range_Value(xlWorkSheet, "D", 12, Math.Round(L3, 3))
                                ' Save writes into the copied file. Quit ends the Excel instance
                                ' that CreateObject started.
                                xlWorkBook.Save()
                                xlWorkBook.Close()
                                app.Quit()
                                ' Restored before the error check, so the user's culture comes
                                ' back even when the export failed.
                                System.Threading.Thread.CurrentThread.CurrentCulture = importText
                                ' Any error since this entity's Err.Clear is shown and ends the
                                ' handler; otherwise the form closes.
                                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Thông báo!") : Exit Sub
                                Me.Close()
                            End If
                        End If
                    Next
                End Using
            ElseIf Xuat_autocad.Checked = True Then
                ' mdl_steel.KhoiTao is called with each fixed key before the command is queued.
                ' This branch passes three keys, while the rdo_mong_bang one passes eight.
                mdl_steel.KhoiTao("KL_DT_1")
                mdl_steel.KhoiTao("KL_DT_2")
                mdl_steel.KhoiTao("KL_DT_3")
                ' The pile-cap, footing and beam quantities to AutoCAD are the project quantity window's
                ' (TKL_VALLAVAN), as the built frmMainPFD and MongDonNew send it from their bTKL_cad.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
                Me.Close()
            ElseIf Xuat_txt.Checked = True Then
                ' When Create_Data_COC returns Nothing, the handler ends without writing a file.
                Dim dt As DataTable = Create_Data_COC("")
                If dt Is Nothing Then Exit Sub
                Dim myDataSet As New DataSet()
                ' The table is wrapped in a new DataSet because the shared exporters take a
                ' DataSet; every txt and csv branch repeats this wrapping.
                myDataSet.Tables.Add(dt)
                ExportDatasetTotxt(myDataSet)
            ElseIf Xuat_csv.Checked = True Then
                Dim dt As DataTable = Create_Data_COC("")
                If dt Is Nothing Then Exit Sub
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTocsv(myDataSet)
            Else
                ' Reached when no output option is selected for this element kind.
                MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
            End If
        ElseIf rdo_mong_bang.Checked = True Then
            If Xuat_excel.Checked = True Then
                ' Same error handling, selection and read-only transaction as the rdo_mong_coc
                ' branch, but the XData comes from XData_TL_MONGBANG and the TL_MB.xls template is
                ' filled.
                On Error Resume Next
                Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                Dim rs As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ed.GetSelection()
                Dim ss As Autodesk.AutoCAD.EditorInput.SelectionSet = rs.Value
                If ss.Count = 0 Then Exit Sub
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    For Each obj As Autodesk.AutoCAD.EditorInput.SelectedObject In ss
                        Dim em As Entity = CType(tr.GetObject(obj.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
                        If em.GetType().Name = "Line" Then
                            Dim mline As Line = CType(em, Line)
                            Dim objs As DBObject = tr.GetObject(mline.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = objs.GetXDataForApplication(mdl_mongdon.XData_TL_MONGBANG)
                            If rb IsNot Nothing Then
                                Err.Clear()
                                Dim the As String = ""
                                For Each ix As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb
                                    If ix.TypeCode = Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString Then
                                        the = ix.Value
                                    End If
                                Next
                                ' Seventeen fields. All are divided by 1000 except L3 and KL, the
                                ' tenth and the last field, which are used as stored.
                                Dim split As String() = the.Split("^")
                                Dim Rx As Decimal = CDbl(split(0)) / 1000
                                Dim Ry As Decimal = CDbl(split(1)) / 1000
                                Dim H1 As Decimal = CDbl(split(2)) / 1000
                                Dim H2 As Decimal = CDbl(split(3)) / 1000
                                Dim D1 As Decimal = CDbl(split(4)) / 1000
                                Dim D2 As Decimal = CDbl(split(5)) / 1000
                                Dim Hth As Decimal = CDbl(split(6)) / 1000
                                Dim Hbt As Decimal = CDbl(split(7)) / 1000
                                Dim H_coc As Decimal = CDbl(split(8)) / 1000
                                Dim L3 As Decimal = CDbl(split(9))
                                Dim b As Decimal = CDbl(split(10)) / 1000
                                Dim l As Decimal = CDbl(split(11)) / 1000
                                Dim h As Decimal = CDbl(split(12)) / 1000
                                Dim B1_B2 As Decimal = CDbl(split(13)) / 1000
                                Dim H_md As Decimal = CDbl(split(14)) / 1000
                                Dim K As Decimal = CDbl(split(15)) / 1000
                                Dim KL As Decimal = CDbl(split(16))

                                Dim path_TL As String = molFunc.Return_App_Path() + "Data\TL_MB.xls"
                                Dim sf As New SaveFileDialog()
                                With sf
                                    .Title = "Chọn nơi lưu..."
                                    .Filter = "Tập tin Excel (*.xls)|*.xls"
                                    If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                                End With
                                ' Overwrites the chosen file with a fresh copy of the template
                                ' before Excel opens it.
                                System.IO.File.Copy(path_TL, sf.FileName, True)
                                Dim importText As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                                Dim app As Object
                                Dim xlWorkBook As Object
                                app = CreateObject("Excel.Application")
                                xlWorkBook = app.Workbooks.Open(sf.FileName)
                                Dim xlWorkSheet As Object
                                xlWorkSheet = xlWorkBook.Worksheets(1)

                                ' Each V string pairs with a rounded number: the string goes to a
                                ' B cell and the number into a D total. V6/V5 is
                                ' (Ry+Rx+H1)*H2*0.1; with Ry 0.3, Rx 0.2, H1 0.5 and H2 1 the text
                                ' ends 1*1*0.1 = 0.1.
                                Dim V6 As String = "(" & Ry & "+" & Rx & "+" & H1 & ")" & "*" & H2 & "*" & 0.1 & " = " & Math.Round(CDbl((Ry + Rx + H1) * H2) * 0.1, 3)
                                Dim V5 As String = Math.Round(CDbl((Ry + Rx + H1) * H2) * 0.1, 3)
                                ' The names are offset by two: the text V9 belongs to the number
                                ' V7, V11 to V9_1, V13 to V11_1, V15 to V13_1 and V17 to V15_1.
                                Dim V9 As String = 2 & "*" & "(" & Ry & "+" & Rx & "+" & H1 & "+" & H2 & ")" & "*" & 0.1 & " = " & Math.Round(CDbl(2 * (Ry + Rx + H1 + H2)) * 0.1, 3)
                                Dim V7 As Decimal = Math.Round(CDbl(2 * (Ry + Rx + H1 + H2)) * 0.1, 3)
                                Dim V11 As String = 2 & "*" & "(" & Ry & "+" & Rx & "+" & H1 & "+" & H2 & ")" & "*" & D2 & " = " & Math.Round(2 * (Ry + Rx + H1 + H2) * D2, 3)
                                Dim V9_1 As Decimal = Math.Round(2 * (Ry + Rx + H1 + H2) * D2, 3)
                                ' The width is printed as b/2 + Rx + b/2, and the height factor is
                                ' Hbt - D2 - Hth. With Hbt 1.5, D2 0.1 and Hth 0.4 that factor is
                                ' 1.
                                Dim V13 As String = 2 & "*" & "(" & b / 2 & "+" & Rx & "+" & b / 2 & "+" & H_coc & ")" & "*" & (Hbt - D2 - Hth) & " = " & Math.Round(2 * (b / 2 + Rx + b / 2 + H_coc) * (Hbt - D2 - Hth), 3)
                                Dim V11_1 As Decimal = Math.Round(2 * (b / 2 + Rx + b / 2 + H_coc) * (Hbt - D2 - Hth), 3)
                                ' L3 is an unscaled multiplier, so this value is L3 times the
                                ' perimeter 2*(b+l) times h.
                                Dim V15 As String = L3 & "*" & 2 & "*" & "(" & b & "+" & l & ")" & "*" & h & " = " & Math.Round(L3 * 2 * (b + l) * h, 3)
                                Dim V13_1 As Decimal = Math.Round(L3 * 2 * (b + l) * h, 3)
                                Dim V17 As String = 2 & "*" & "(" & B1_B2 & "+" & H_md & ")" & "*" & K & " = " & Math.Round(2 * (B1_B2 + H_md) * K, 3)
                                Dim V15_1 As Decimal = Math.Round(2 * (B1_B2 + H_md) * K, 3)
                                ' Va to Ve are the volume texts for B22 to B30; S_a to S_e are
                                ' their rounded values, summed into D20.
                                Dim Va As String = "(" & Ry & "+" & Rx & "+" & H1 & ")" & "*" & H2 & "*" & D2 & " = " & Math.Round((Ry + Rx + H1) * H2 * D2, 3)
                                Dim S_a As Decimal = Math.Round((Ry + Rx + H1) * H2 * D2, 3)
                                ' Follows the frustum formula h/6*(A1 + (a1+a2)*(b1+b2) + A2),
                                ' with one face H2 by (Ry+Rx+H1) and the other H_coc by (b+Rx).
                                ' The text repeats the expression factor by factor.
                                Dim Vb As String = Hth & "/" & 6 & "*" & "(" & H2 & "*" & "(" & Ry & "+" & Rx & "+" & H1 & ")" & "+" & "(" & H2 & "+" & H_coc & ")" & "*" & "(" & Ry & "+" & Rx & "+" & H1 & "+" & b & "+" & Rx & ")" & "+" & H_coc & "*" & (b + Rx) & ") = " & Math.Round(Hth / 6 * ((H2 * (Ry + Rx + H1)) + ((H2 + H_coc) * (Ry + Rx + H1 + b + Rx)) + H_coc * (b + Rx)), 3)
                                Dim S_b As Decimal = Math.Round(Hth / 6 * ((H2 * (Ry + Rx + H1)) + ((H2 + H_coc) * (Ry + Rx + H1 + b + Rx)) + H_coc * (b + Rx)), 3)
                                Dim Vc As String = "(" & b / 2 & "+" & Rx & "+" & b / 2 & ")" & "*" & H_coc & "*" & (Hbt - D2 - Hth) & " = " & Math.Round((b / 2 + Rx + b / 2) * H_coc * (Hbt - D2 - Hth), 3)
                                Dim S_c As Decimal = Math.Round((b / 2 + Rx + b / 2) * H_coc * (Hbt - D2 - Hth), 3)
                                Dim Vd As String = L3 & "*" & b & "*" & l & "*" & h & " = " & Math.Round(L3 * b * l * h, 3)
                                Dim S_d As Decimal = Math.Round(L3 * b * l * h, 3)
                                Dim Ve As String = B1_B2 & "*" & H_md & "*" & K & " = " & Math.Round(B1_B2 * H_md * K, 3)
                                Dim S_e As Decimal = Math.Round(B1_B2 * H_md * K, 3)
                                ' Layout in the template: formula texts in column B, totals in
                                ' column D at rows 5, 7, 18 and 20.
                                Set_Range_Value(xlWorkSheet, "B", 6, V6)
                                Set_Range_Value(xlWorkSheet, "D", 5, V5)
                                Set_Range_Value(xlWorkSheet, "B", 9, V9)
                                Set_Range_Value(xlWorkSheet, "B", 11, V11)
                                Set_Range_Value(xlWorkSheet, "B", 13, V13)
                                Set_Range_Value(xlWorkSheet, "B", 15, V15)
                                Set_Range_Value(xlWorkSheet, "B", 17, V17)
                                ' Adds the five perimeter terms after each has been rounded, so D7
                                ' equals the sum of the rounded values behind the B9 to B17 texts.
                                Set_Range_Value(xlWorkSheet, "D", 7, V7 + V9_1 + V11_1 + V13_1 + V15_1)
                                ' KL is written unscaled to both the text cell B19 and the total
                                ' cell D18.
                                Set_Range_Value(xlWorkSheet, "B", 19, KL)
                                Set_Range_Value(xlWorkSheet, "D", 18, KL)
                                Set_Range_Value(xlWorkSheet, "B", 22, Va)
                                Set_Range_Value(xlWorkSheet, "B", 24, Vb)
                                Set_Range_Value(xlWorkSheet, "B", 26, Vc)
                                Set_Range_Value(xlWorkSheet, "B", 28, Vd)
                                Set_Range_Value(xlWorkSheet, "B", 30, Ve)
                                ' Sum of the five rounded volumes S_a to S_e.
                                Set_Range_Value(xlWorkSheet, "D", 20, S_a + S_b + S_c + S_d + S_e)
                                ' Same save, quit, culture restore and error check as in the
                                ' rdo_mong_coc branch.
                                xlWorkBook.Save()
                                xlWorkBook.Close()
                                app.Quit()
                                System.Threading.Thread.CurrentThread.CurrentCulture = importText
                                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Thông báo!") : Exit Sub
                                Me.Close()
                            End If
                        End If
                    Next
                End Using
            ElseIf Xuat_autocad.Checked = True Then
                ' Eight keys are set here. xuat_tien_luong_mong_bang1 is then called directly
                ' rather than queued as a command, so it runs before the form closes.
                mdl_steel.KhoiTao("KL_DT_1")
                mdl_steel.KhoiTao("KL_DT_2")
                mdl_steel.KhoiTao("KL_DT_3")
                mdl_steel.KhoiTao("KL_DT_4")
                mdl_steel.KhoiTao("KL_DT_5")
                mdl_steel.KhoiTao("KL_DT_6")
                mdl_steel.KhoiTao("KL_DT_7")
                mdl_steel.KhoiTao("KL_DT_8")
                xuat_tien_luong_mong_bang1()
                Me.Close()
            ElseIf Xuat_txt.Checked = True Then
                ' Create_Data_MBANG supplies the table for both the txt and the csv choice;
                ' Nothing ends the handler.
                Dim dt As DataTable = Create_Data_MBANG("")
                If dt Is Nothing Then Exit Sub
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTotxt(myDataSet)
            ElseIf Xuat_csv.Checked = True Then
                Dim dt As DataTable = Create_Data_MBANG("")
                If dt Is Nothing Then Exit Sub
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTocsv(myDataSet)
            Else
                MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
            End If
        ElseIf rdo_mong_don.Checked = True Then
            If Xuat_excel.Checked = True Then
                On Error Resume Next
                Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                Dim rs As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ed.GetSelection()
                Dim ss As Autodesk.AutoCAD.EditorInput.SelectionSet = rs.Value
                If ss.Count = 0 Then Exit Sub
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    For Each obj As Autodesk.AutoCAD.EditorInput.SelectedObject In ss
                        Dim em As Entity = CType(tr.GetObject(obj.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
                        If em.GetType().Name = "Line" Then
                            Dim mline As Line = CType(em, Line)
                            Dim objs As DBObject = tr.GetObject(mline.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            ' This branch reads the single-footing data, the rdo_mong_coc
                            ' branch the pile caps' (XData_MONGCOC), each in its own field order.
                            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = objs.GetXDataForApplication(mdl_mongdon.XData_mongdon)
                            If rb IsNot Nothing Then
                                Err.Clear()
                                Dim the As String = ""
                                For Each ix As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb
                                    If ix.TypeCode = Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString Then
                                        the = ix.Value
                                    End If
                                Next
                                ' Unlike the other kinds, none of these nine fields is scaled when
                                ' read. Each formula divides by 1000 inline, and totall_kl, the
                                ' last field, is used unscaled.
                                Dim split As String() = the.Split("^")
                                Dim H1 As Decimal = CDbl(split(0))
                                Dim H2 As Decimal = CDbl(split(1))
                                Dim H3 As Decimal = CDbl(split(2))
                                Dim Hs As Decimal = CDbl(split(3))
                                Dim Hng2 As Decimal = CDbl(split(4))
                                Dim Hng1 As Decimal = CDbl(split(5))
                                Dim L1 As Decimal = CDbl(split(6))
                                Dim L2 As Decimal = CDbl(split(7))
                                Dim totall_kl As Decimal = CDbl(split(8))

                                Dim path_TL As String = molFunc.Return_App_Path() + "Data\TL_MD.xls"
                                Dim sf As New SaveFileDialog()
                                With sf
                                    .Title = "Chọn nơi lưu..."
                                    .Filter = "Tập tin Excel (*.xls)|*.xls"
                                    If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                                End With
                                System.IO.File.Copy(path_TL, sf.FileName, True)
                                Dim importText As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                                Dim app As Object
                                Dim xlWorkBook As Object
                                app = CreateObject("Excel.Application")
                                xlWorkBook = app.Workbooks.Open(sf.FileName)
                                Dim xlWorkSheet As Object
                                xlWorkSheet = xlWorkBook.Worksheets(1)

                                ' H1 is added twice to each side. With H1 100, H2 1000 and H3
                                ' 1200, the text is 1.2*1.4*0.1 = 0.168.
                                Dim V6 As String = (H2 + (2 * H1)) / 1000 & "*" & (H3 + (2 * H1)) / 1000 & "*" & H1 / 1000 & " = " & Math.Round((H2 + (2 * H1)) / 1000 * (H3 + (2 * H1)) / 1000 * H1 / 1000, 3)
                                Set_Range_Value(xlWorkSheet, "B", 6, V6)
                                Dim V5 As Decimal = Math.Round((H2 + (2 * H1)) / 1000 * (H3 + (2 * H1)) / 1000 * H1 / 1000, 3)
                                Set_Range_Value(xlWorkSheet, "D", 5, V5)
                                Dim V9 As String = 2 & "*" & "(" & H2 / 1000 & "+" & H3 / 1000 & ")" & "*" & Hs / 1000 & " = " & Math.Round(2 * (H2 / 1000 + H3 / 1000) * Hs / 1000, 3)
                                Set_Range_Value(xlWorkSheet, "B", 9, V9)
                                Dim Va_V11 As String = 2 & "*" & "(" & L1 / 1000 & "+" & L2 / 1000 & ")" & "*" & Hng1 / 1000 & " = " & Math.Round(2 * (L1 / 1000 + L2 / 1000) * Hng1 / 1000, 3)
                                Set_Range_Value(xlWorkSheet, "B", 11, Va_V11)
                                ' Vc_V14 keeps the unrounded sum of the B9 and B11 terms and is
                                ' rounded only when written to D7.
                                Dim Vc_V14 As Decimal = (2 * (H2 / 1000 + H3 / 1000) * Hs / 1000) + (2 * (L1 / 1000 + L2 / 1000) * Hng1 / 1000)
                                Set_Range_Value(xlWorkSheet, "D", 7, Math.Round((Vc_V14), 3))
                                Dim Va_V16 As String = (H2 / 1000) & "*" & (H3 / 1000) & "*" & (Hs / 1000) & " = " & Math.Round(H2 / 1000 * H3 / 1000 * Hs / 1000, 3)
                                Set_Range_Value(xlWorkSheet, "B", 16, Va_V16)
                                Dim Vb_V20 As String = (L1 / 1000) & "*" & (L2 / 1000) & "*" & (Hng1 / 1000) & " = " & Math.Round(L1 / 1000 * L2 / 1000 * Hng1 / 1000, 3)
                                Set_Range_Value(xlWorkSheet, "B", 20, Vb_V20)
                                ' The same frustum formula: Hng2/6 times the H2*H3 face, plus the
                                ' mixed term, plus the face with 0.1 added to each of the scaled
                                ' L1 and L2. The text goes to B18 even though the variable is
                                ' named V10.
                                Dim V10 As String = "(" & Hng2 / 1000 & "/" & 6 & ")" & "*" & "(" & (H2 / 1000) & "*" & (H3 / 1000) & "+" & "(" & H2 / 1000 & "+" & (L1 / 1000 + 0.1) & ")" & "*" & "(" & H3 / 1000 & "+" & (L2 / 1000 + 0.1) & ")" & "+" & (L1 / 1000 + 0.1) & "*" & (L2 / 1000 + 0.1) & ")" & " = " & Math.Round((Hng2 / 1000) / 6 * ((H2 / 1000 * H3 / 1000) + (H2 / 1000 + (L1 / 1000 + 0.1)) * (H3 / 1000 + (L2 / 1000 + 0.1)) + (L1 / 1000 + 0.1) * (L2 / 1000 + 0.1)), 3)
                                Set_Range_Value(xlWorkSheet, "B", 18, V10)
                                ' D14 recomputes the three volumes from the raw fields and rounds
                                ' only the total, so it is not the sum of the rounded B16, B18 and
                                ' B20 values.
                                Set_Range_Value(xlWorkSheet, "D", 14, Math.Round((H2 / 1000 * H3 / 1000 * Hs / 1000) + (L1 / 1000 * L2 / 1000 * Hng1 / 1000) + (Hng2 / 1000) / 6 * ((H2 / 1000 * H3 / 1000) + (H2 / 1000 + (L1 / 1000 + 0.1)) * (H3 / 1000 + (L2 / 1000 + 0.1)) + (L1 / 1000 + 0.1) * (L2 / 1000 + 0.1)), 3))
                                ' totall_kl goes unscaled to B13 as text and to D22 as a number.
                                Set_Range_Value(xlWorkSheet, "B", 13, Math.Round(totall_kl, 3) & " = " & Math.Round(totall_kl, 3))
                                Set_Range_Value(xlWorkSheet, "D", 22, Math.Round(totall_kl, 3))
                                xlWorkBook.Save()
                                xlWorkBook.Close()
                                app.Quit()
                                System.Threading.Thread.CurrentThread.CurrentCulture = importText
                                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Thông báo!") : Exit Sub
                                Me.Close()
                            End If
                        End If
                    Next
                End Using
            ElseIf Xuat_autocad.Checked = True Then
                ' Same three keys and the same queued command as the rdo_mong_coc AutoCAD branch.
                mdl_steel.KhoiTao("KL_DT_1")
                mdl_steel.KhoiTao("KL_DT_2")
                mdl_steel.KhoiTao("KL_DT_3")
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
                Me.Close()
            ElseIf Xuat_txt.Checked = True Then
                Dim dt As DataTable = Create_Data_DON("")
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTotxt(myDataSet)
            ElseIf Xuat_csv.Checked = True Then
                Dim dt As DataTable = Create_Data_DON("")
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTocsv(myDataSet)
            Else
                MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
            End If
        ElseIf rdo_cot.Checked = True Then
            If Xuat_excel.Checked = True Then
                ' The Excel and AutoCAD choices for rdo_cot both queue XTL_VALLAVAN. The '_.'
                ' prefix asks for the global, built-in command name, activate is False, and this
                ' branch leaves the form open.
                Dim dm As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                Dim acDoc As Document = dm.MdiActiveDocument
                ' When no document is active, the handler ends without queuing anything.
                If acDoc Is Nothing Then Exit Sub
                acDoc.SendStringToExecute("_.XTL_VALLAVAN" & " ", False, False, False)
            ElseIf Xuat_autocad.Checked = True Then
                Dim dm As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
                Dim acDoc As Document = dm.MdiActiveDocument
                If acDoc Is Nothing Then Exit Sub
                acDoc.SendStringToExecute("_.XTL_VALLAVAN" & " ", False, False, False)
            ElseIf Xuat_txt.Checked = True Then
                ' Create_Data_COT feeds both the txt and the csv exporter; Nothing ends the
                ' handler.
                Dim dt As DataTable = Create_Data_COT("")
                If dt Is Nothing Then Exit Sub
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTotxt(myDataSet)
            ElseIf Xuat_csv.Checked = True Then
                Dim dt As DataTable = Create_Data_COT("")
                If dt Is Nothing Then Exit Sub
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTocsv(myDataSet)
            Else
                MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
            End If
        ElseIf rdo_dam.Checked = True Then
            If Xuat_excel.Checked = True Then
                ' For rdo_dam the Excel export is done by myCommand.E_DAM, not by filling a
                ' template in this handler.
                myCommand.E_DAM()
                Me.Close()
            ElseIf Xuat_autocad.Checked = True Then
                ' Only the command is queued here; no mdl_steel.KhoiTao key is set first.
                Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
                Me.Close()
            ElseIf Xuat_txt.Checked = True Then
                Dim dt As DataTable = Create_Data_DAM("")
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTotxt(myDataSet)
            ElseIf Xuat_csv.Checked = True Then
                Dim dt As DataTable = Create_Data_DAM("")
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTocsv(myDataSet)
            Else
                MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
            End If
        ElseIf rdo_cot_dam_san.Checked = True Then
            If Xuat_excel.Checked = True Then
                ' Same selection loop as the footing branches, reading XData_MAT_BANG_KET_CAU and
                ' filling TL_MBKC.xls.
                On Error Resume Next
                Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
                Dim rs As Autodesk.AutoCAD.EditorInput.PromptSelectionResult = ed.GetSelection()
                Dim ss As Autodesk.AutoCAD.EditorInput.SelectionSet = rs.Value
                If ss.Count = 0 Then Exit Sub
                Dim db As Autodesk.AutoCAD.DatabaseServices.Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    For Each obj As Autodesk.AutoCAD.EditorInput.SelectedObject In ss
                        Dim em As Entity = CType(tr.GetObject(obj.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
                        If em.GetType().Name = "Line" Then
                            Dim mline As Line = CType(em, Line)
                            Dim objs As DBObject = tr.GetObject(mline.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                            Dim rb As Autodesk.AutoCAD.DatabaseServices.ResultBuffer = objs.GetXDataForApplication(mdl_mongdon.XData_MAT_BANG_KET_CAU)
                            If rb IsNot Nothing Then
                                Err.Clear()
                                Dim the As String = ""
                                For Each ix As Autodesk.AutoCAD.DatabaseServices.TypedValue In rb
                                    If ix.TypeCode = Autodesk.AutoCAD.DatabaseServices.DxfCode.ExtendedDataAsciiString Then
                                        the = ix.Value
                                    End If
                                Next
                                ' Sixteen fields. b1, loai_dam, loai_dam_phu and h4 stay unscaled,
                                ' and the rest are divided by 1000. b1 is the divisor in h4/b1, so
                                ' a zero b1 raises an error that is skipped here and reported
                                ' through Err after saving.
                                Dim split As String() = the.Split("^")
                                Dim b1 As Decimal = CDbl(split(0))
                                Dim h1 As Decimal = CDbl(split(1)) / 1000
                                Dim h2 As Decimal = CDbl(split(2)) / 1000
                                Dim h3 As Decimal = CDbl(split(3)) / 1000
                                Dim loai_dam As Decimal = CDbl(split(4))
                                Dim b2 As Decimal = CDbl(split(5)) / 1000
                                Dim b3 As Decimal = CDbl(split(6)) / 1000
                                Dim b4 As Decimal = CDbl(split(7)) / 1000
                                Dim loai_dam_phu As Decimal = CDbl(split(8))
                                Dim b5 As Decimal = CDbl(split(9)) / 1000
                                Dim b6 As Decimal = CDbl(split(10)) / 1000
                                Dim b7 As Decimal = CDbl(split(11)) / 1000
                                Dim h4 As Decimal = CDbl(split(12))
                                Dim b8 As Decimal = CDbl(split(13)) / 1000
                                Dim b9 As Decimal = CDbl(split(14)) / 1000
                                Dim b10 As Decimal = CDbl(split(15)) / 1000

                                Dim path_TL As String = molFunc.Return_App_Path() + "Data\TL_MBKC.xls"
                                Dim sf As New SaveFileDialog()
                                With sf
                                    .Title = "Chọn nơi lưu..."
                                    .Filter = "Tập tin Excel (*.xls)|*.xls"
                                    If .ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
                                End With
                                System.IO.File.Copy(path_TL, sf.FileName, True)
                                Dim importText As System.Globalization.CultureInfo = System.Threading.Thread.CurrentThread.CurrentCulture
                                System.Threading.Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
                                Dim app As Object
                                Dim xlWorkBook As Object
                                app = CreateObject("Excel.Application")
                                xlWorkBook = app.Workbooks.Open(sf.FileName)
                                Dim xlWorkSheet As Object
                                xlWorkSheet = xlWorkBook.Worksheets(1)

                                'V7
                                Dim V7 As String = b1 & "^" & h1 & "^" & h2 & "^" & h3 & "^" & loai_dam & "^" & b2 & "^" & b3 & "^" & b4 & "^" &
                                                         loai_dam_phu & "^" & b5 & "^" & b6 & "^" & b7 & "^" & h4 & "^" & b8 & "^" & b9 & "^" & b10

                                'V8
                                Dim u_b6_dd_b8_clong_nhonhat As Decimal = Math.Round(((h4 / b1) * b8 * 2 * (b9 + b10)) - (b1 * h3 * 2 * (b9 + b10)), 3)
                                ' h4/b1*b8*2*(b9+b10) less b1*h3*2*(b9+b10). The text is written
                                ' twice, to B7 and again to B21.
                                Dim V8 As String = h4 / b1 & "*" & b8 & "*" & 2 & "*" & "(" & b9 & "+" & b10 & ")" & "-" & b1 & "*" & h3 & "*" & 2 & "*" &
                                                      "(" & b9 & "+" & b10 & ")" & " = " & u_b6_dd_b8_clong_nhonhat
                                'V9
                                Dim u_nap_ngang_max_SG As Decimal = Math.Round((loai_dam_phu * b5 * (b6 + 2 * b7)) + (loai_dam * b2 * (b3 + 2 * b4)) - (h4 * (b4 * 2 * (b9 + b10))), 3)
                                ' loai_dam_phu and loai_dam act as plain multipliers. With
                                ' loai_dam_phu 2, b5 0.2, b6 0.3, b7 0.1, and loai_dam and h4 both
                                ' 0, the value is 2*0.2*(0.3+0.2) = 0.2.
                                Dim V9 As String = loai_dam_phu & "*" & b5 & "*(" & b6 & "+" & 2 & "*" & b7 & ")+" & loai_dam & "*" & b2 & "*(" & b3 & "+" & 2 & "*" & b4 & ")-" & h4 & "*(" & b4 & "*" & 2 & "*(" & b9 & "+" & b10 & ")) = " & u_nap_ngang_max_SG
                                'V10
                                Dim u_S19 As Decimal = Math.Round(b1 * ((h1 * h2) + (2 * h3 * (h1 + h2)) - ((h4 / b1) * b9 * b10) - (loai_dam_phu * b5 * b6) - (loai_dam * b2 * b3)), 3)
                                ' b1 times the h1*h2 area plus the 2*h3*(h1+h2) band, less the
                                ' h4/b1*b9*b10, loai_dam_phu*b5*b6 and loai_dam*b2*b3 areas.
                                Dim V10 As String = b1 & "*(" & h1 & "*" & h2 & "+" & 2 & "*" & h3 & "*(" & h1 & "+" & h2 & ")-" & h4 / b1 & "*" & b9 & "*" & b10 & "-" & loai_dam_phu & "*" & b5 & "*" & b6 & "-" & loai_dam & "*" & b2 & "*" & b3 & ") = " & u_S19

                                ' Sum of the three rounded parts. It is written to D5 and again to
                                ' D19, with the V8 to V10 texts repeated in rows 21 to 25.
                                Dim u_S26 As Decimal = u_b6_dd_b8_clong_nhonhat + u_nap_ngang_max_SG + u_S19

                                Dim u_S20 As Decimal = Math.Round((h4 / b1) * ((b8 * b9 * b10) - (b1 * h3 * b9 * b10)), 3)
                                Dim V11 As String = h4 / b1 & "*(" & b8 & "*" & b9 & "*" & b10 & "-" & b1 & "*" & h3 & "*" & b9 & "*" & b10 & ") = " & u_S20

                                Dim u_S21 As Decimal = Math.Round((b1 * ((loai_dam_phu * b5 * b6 * b7) + (loai_dam * b2 * b3 * b4))) - (h4 * b4 * b9 * b10), 3)
                                Dim V12 As String = b1 & "*((" & loai_dam_phu & "*" & b5 & "*" & b6 & "*" & b7 & ")+(" & loai_dam & "*" & b2 & "*" & b3 & "*" & b4 & "))-(" & h4 & "*" & b4 & "*" & b9 & "*" & b10 & ") = " & u_S21

                                ' With b1 2, h1 0.5, h2 0.3 and h3 0.1, this is 2*0.5*0.3*0.1 =
                                ' 0.03.
                                Dim u_S22 As Decimal = Math.Round(b1 * h1 * h2 * h3, 3)
                                Dim V13 As String = b1 & "*" & h1 & "*" & h2 & "*" & h3 & " = " & u_S22

                                ' Sum of the rounded u_S20, u_S21 and u_S22, written to D12; their
                                ' texts go to B14, B16 and B18.
                                Dim u_S27 As Decimal = u_S20 + u_S21 + u_S22
                                Set_Range_Value(xlWorkSheet, "B", 7, V8)
                                Set_Range_Value(xlWorkSheet, "B", 9, V9)
                                Set_Range_Value(xlWorkSheet, "B", 11, V10)
                                Set_Range_Value(xlWorkSheet, "D", 5, u_S26)

                                Set_Range_Value(xlWorkSheet, "B", 14, V11)
                                Set_Range_Value(xlWorkSheet, "B", 16, V12)
                                Set_Range_Value(xlWorkSheet, "B", 18, V13)
                                Set_Range_Value(xlWorkSheet, "D", 12, u_S27)

                                Set_Range_Value(xlWorkSheet, "B", 21, V8)
                                Set_Range_Value(xlWorkSheet, "B", 23, V9)
                                Set_Range_Value(xlWorkSheet, "B", 25, V10)
                                Set_Range_Value(xlWorkSheet, "D", 19, u_S26)

                                ' Same save, quit, culture restore and error check as the other
                                ' template branches.
                                xlWorkBook.Save()
                                xlWorkBook.Close()
                                app.Quit()
                                System.Threading.Thread.CurrentThread.CurrentCulture = importText
                                If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Thông báo!") : Exit Sub
                                Me.Close()
                            End If
                        End If
                    Next
                End Using
            ElseIf Xuat_autocad.Checked = True Then
                ' A single key is set here. xuat_tien_luong_MBKC then runs directly, before the
                ' form closes.
                mdl_steel.KhoiTao("KL_MAT_BANG_KET_CAU")
                xuat_tien_luong_MBKC()
                Me.Close()
            ElseIf Xuat_txt.Checked = True Then
                ' Create_Data_MBKC_OK supplies the table for both the txt and the csv choice.
                Dim dt As DataTable = Create_Data_MBKC_OK("")
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTotxt(myDataSet)
            ElseIf Xuat_csv.Checked = True Then
                Dim dt As DataTable = Create_Data_MBKC_OK("")
                Dim myDataSet As New DataSet()
                myDataSet.Tables.Add(dt)
                ExportDatasetTocsv(myDataSet)
            Else
                MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
            End If
        ElseIf rdo_thang_bo.Checked = True Then
            ' For rdo_thang_bo and for rdo_be_cac_loai only a message is shown, and no export
            ' runs.
            MsgBox("Tính năng sẽ được cập nhật sau...", MsgBoxStyle.Information, "Thông báo!")
        ElseIf rdo_be_cac_loai.Checked = True Then
            MsgBox("Tính năng sẽ được cập nhật sau...", MsgBoxStyle.Information, "Thông báo!")
        Else
            ' Reached when none of the element radio buttons is checked.
            MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
        End If
    End Sub

#End Region


End Class

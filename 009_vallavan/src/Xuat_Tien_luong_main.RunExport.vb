' Builds quantity take-off output for one kind of structure, chosen by the rdo_* radio buttons, in
' one of four formats, chosen by the Xuat_* radio buttons. In the Excel path for four of the
' kinds, the user selects drawing objects. Each Line that carries XData under the kind's
' application name supplies a '^'-separated string of dimensions. The string is parsed, scaled and
' turned into formula strings and rounded results, which are written into a copy of a template
' workbook through late-bound Excel automation. Other paths hand the work to routines outside this
' class (KhoiTao, Create_Data_*, ExportDatasetTo*, E_COT, EX_ccb and others). The Excel paths
' follow a fixed order: read the XData, ask for a save path, copy the template, switch the thread
' culture, write cells, save and quit, restore the culture, and only then check Err.
Imports System.Data.OleDb
Imports System.Data
Imports A = Microsoft.Office.Interop.Excel
Imports System.IO
Imports system.globalization
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches on the first checked structure radio, in the order rdo_mong_coc, rdo_mong_bang,
    ''' rdo_mong_don, rdo_cot, rdo_dam, rdo_cot_dam_san, rdo_thang_bo, rdo_be_cac_loai. Within each
    ''' kind it then picks the first checked format, in the order Excel, AutoCAD, txt, csv. If no
    ''' structure radio is checked, an information box is shown and nothing is exported.
    ''' </summary>
    Private Sub btn_thuc_hien_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_thuc_hien.Click
        ' Runs before any branch, so the form's settings are stored under this key even when the
        ' user later cancels the selection or the save dialog.
        RegistryHelper_lanhto.SaveAllSettings("sxCAD\xuat_tien_luong", Me)
        ' Pile foundation kind. Its Excel path reads XData registered under XData_MONGCOC and
        ' fills the TL_MC.xls template.
        If rdo_mong_coc.Checked Then
            If Xuat_excel.Checked Then
                ' From here to the end of the procedure, run-time errors do not stop execution;
                ' the failing statement is skipped and Err keeps the error. The later Err.Number
                ' check is the only place such errors surface.
                On Error Resume Next
                Dim acCurEd As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                ' Prompts in the active AutoCAD document. If the prompt is cancelled, Value may
                ' hold no set; with Resume Next active, the following statements then run without
                ' reaching the loop body.
                Dim acSSPrompt As PromptSelectionResult = acCurEd.GetSelection()
                Dim acSSet As SelectionSet
                acSSet = acSSPrompt.Value
                ' An empty selection ends the click without closing the form, so the user can
                ' choose other options and try again.
                If acSSet.Count = 0 Then Return
                Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    ' Every selected object is visited. Each Line that carries the XData opens its
                    ' own save dialog and writes its own workbook.
                    For Each acSSObj As SelectedObject In acSSet
                        Dim ent As Entity = tr.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                        ' Compares the exact runtime class name, so only objects whose class is
                        ' named "Line" are examined. Polylines, blocks and other entities are
                        ' skipped silently.
                        Select Case ent.GetType.Name
                            Case "Line"
                                Dim acline As Line = ent
                                Dim objPoly As DBObject = tr.GetObject(acline.ObjectId, OpenMode.ForRead)
                                Dim rb As ResultBuffer
                                ' Returns Nothing when this line has no XData for that application
                                ' name. Such lines are ignored without any message.
                                rb = objPoly.GetXDataForApplication(XData_MONGCOC)
                                If Not (rb Is Nothing) Then
                                    ' Resets the error state once a tagged line is found. The
                                    ' Err.Number check further down therefore reports only
                                    ' failures in parsing, file copying or Excel automation for
                                    ' this line.
                                    Err.Clear()
                                    Dim strData As String = ""
                                    ' Walks every typed value and overwrites strData at each code
                                    ' 1000 string. If several string entries exist, the last one
                                    ' wins. If none exists, strData stays "" and Split yields a
                                    ' single empty element.
                                    For Each tv As TypedValue In rb
                                        If tv.TypeCode = 1000 Then
                                            strData = (tv.Value)
                                        End If
                                    Next
                                    Dim arr() As String
                                    ' The dimension string is expected to hold at least nine
                                    ' '^'-separated fields. A shorter string makes the later
                                    ' arr(i) index fail, which Resume Next skips, leaving that
                                    ' variable at 0.
                                    arr = strData.Split("^")
                                    Dim Hgl_block_coc, Ln_coc, Wn_coc, Hc_coc As Decimal
                                    Dim R_coc, Ln_block, Wn_block, Hgl_dau_coc, As_dau_coc As Decimal
                                    ' Each String / 1000 converts the text to Double using the
                                    ' thread culture at this point, which is still the user's
                                    ' culture because the en-US switch comes later. For example,
                                    ' "1200" gives 1.2. Text that cannot be converted leaves the
                                    ' variable at 0 and sets Err.
                                    Hgl_block_coc = arr(0) / 1000 : Ln_coc = arr(1) / 1000 : Wn_coc = arr(2) / 1000 : Hc_coc = arr(3) / 1000
                                    R_coc = arr(4) / 1000 : Ln_block = arr(5) / 1000 : Wn_block = arr(6) / 1000 : Hgl_dau_coc = arr(7) / 1000
                                    ' As_dau_coc is taken as written, not divided by 1000, unlike
                                    ' the eight fields before it.
                                    As_dau_coc = CDbl(arr(8))

                                    ' Return_App_Path() is concatenated directly with "Data\", so
                                    ' it must already end with a path separator for the template
                                    ' path to resolve.
                                    Dim myworkbook As String = Return_App_Path() & "Data\TL_MC.xls"

                                    ' nơi lưu tập tin mới:
                                    Dim dlgSave As New SaveFileDialog
                                    With dlgSave
                                        .Title = "Chọn nơi lưu..."
                                        .Filter = "Tập tin Excel (*.xls)|*.xls"
                                        ' Cancelling leaves before the culture is changed and
                                        ' before Excel starts, so there is nothing to restore. The
                                        ' Using block still disposes the transaction.
                                        If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
                                    End With
                                    ' Overwrites any existing file at the chosen path with a fresh
                                    ' copy of the template. The workbook is therefore always
                                    ' rebuilt from the template rather than appended to.
                                    File.Copy(myworkbook, dlgSave.FileName, True)

                                    ' The current culture is saved before the switch. While en-US
                                    ' is active, every Decimal or Double concatenated into formula
                                    ' text is formatted with '.' as the decimal point, regardless
                                    ' of the user's regional settings.
                                    Dim oldCI As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
                                    Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

                                    ' Late binding through Object: members such as Workbooks.Open
                                    ' are resolved at run time. Any failure here, such as Excel
                                    ' not being installed, is only reported by the Err check after
                                    ' cleanup.
                                    Dim excel As Object = CreateObject("Excel.Application")
                                    Dim wBook As Object = excel.Workbooks.Open(dlgSave.FileName)
                                    ' Writes go to the first worksheet of the copied template,
                                    ' whatever its name.
                                    Dim wSheet As Object = wBook.Worksheets(1)
                                    ' The text for B6 shows the expression and its result, while
                                    ' D5 gets the bare rounded number. Example: Hgl_block_coc 1.2
                                    ' and Ln_coc 0.8 give (1.4)*(1.0)*0.1, so "1.4*1*0.1 = 0.14"
                                    ' goes to B6 and 0.14 goes to D5.
                                    Set_Range_Value(wSheet, "B", 6, Hgl_block_coc + 0.2 & "*" & Ln_coc + 0.2 & "*" & 0.1 & " = " & System.Math.Round(((Hgl_block_coc + 0.2) * (Ln_coc + 0.2) * 0.1), 3))
                                    Set_Range_Value(wSheet, "D", 5, System.Math.Round(((Hgl_block_coc + 0.2) * (Ln_coc + 0.2) * 0.1), 3))
                                    ' B9 and B11 hold two perimeter-times-height terms. D7 holds
                                    ' their sum, rounded once after adding the unrounded terms, so
                                    ' D7 can differ in the last digit from the sum of the two
                                    ' displayed values.
                                    Set_Range_Value(wSheet, "B", 9, 2 & "*(" & Hgl_block_coc & "+" & Ln_coc & ")" & "*" & Wn_coc & " = " & System.Math.Round(2 * (Hgl_block_coc + Ln_coc) * Wn_coc, 3))
                                    Set_Range_Value(wSheet, "B", 11, 2 & "*(" & Ln_block & "+" & Wn_block & ")" & "*" & Hgl_dau_coc & " = " & System.Math.Round(2 * (Ln_block + Wn_block) * Hgl_dau_coc, 3))
                                    Set_Range_Value(wSheet, "D", 7, System.Math.Round(2 * (Hgl_block_coc + Ln_coc) * Wn_coc + 2 * (Ln_block + Wn_block) * Hgl_dau_coc, 3))
                                    ' Subtracts the Hc_coc*R_coc area from the
                                    ' Hgl_block_coc*Ln_coc area before multiplying by Wn_coc. A
                                    ' negative result is written as is when the subtracted area is
                                    ' larger.
                                    Set_Range_Value(wSheet, "B", 16, "((" & Hgl_block_coc & "*" & Ln_coc & ")-(" & Hc_coc & "*" & R_coc & "))*" & Wn_coc & " = " & System.Math.Round((Hgl_block_coc * Ln_coc - Hc_coc * R_coc) * Wn_coc, 3))
                                    Set_Range_Value(wSheet, "B", 18, Ln_block & "*" & Wn_block & "*" & Hgl_dau_coc & " = " & System.Math.Round(Ln_block * Wn_block * Hgl_dau_coc, 3))
                                    ' D14 combines the B16 and B18 terms in the same way as D7:
                                    ' unrounded terms are added, then the total is rounded to
                                    ' three places.
                                    Set_Range_Value(wSheet, "D", 14, System.Math.Round((Hgl_block_coc * Ln_coc - Hc_coc * R_coc) * Wn_coc + (Ln_block * Wn_block * Hgl_dau_coc), 3))
                                    ' B13 repeats the same rounded value on both sides of "=",
                                    ' because As_dau_coc is used directly rather than computed.
                                    Set_Range_Value(wSheet, "B", 13, System.Math.Round(As_dau_coc, 3) & " = " & System.Math.Round(As_dau_coc, 3))
                                    Set_Range_Value(wSheet, "D", 12, System.Math.Round(As_dau_coc, 3))
                                    ' Save, Close and Quit run before the culture is restored. A
                                    ' failure in any of them is skipped and then caught by the Err
                                    ' check below.
                                    wBook.Save()
                                    wBook.Close()
                                    excel.Quit()
                                    ' Restored before the Err check, so the original culture comes
                                    ' back even when an earlier statement in this block failed.
                                    System.Threading.Thread.CurrentThread.CurrentCulture = oldCI
                                    ' On any recorded error, the message is shown and the click
                                    ' ends with the form still open. The output file may then
                                    ' already exist in a partly written state.
                                    If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Thông báo!") : Exit Sub
                                    ' Closing happens inside the selection loop, after the first
                                    ' tagged line finishes without error.
                                    Me.Close()

                                End If
                        End Select
                    Next
                End Using
            Else
                ' The AutoCAD path prepares three entries through KhoiTao and then calls the
                ' routine on frmMainPFD, with no selection made here.
                If Xuat_autocad.Checked Then
                    ' KhoiTao is called with each name before the export routine runs, in the same
                    ' order each time.
                    KhoiTao("KL_DT_1") : KhoiTao("KL_DT_2") : KhoiTao("KL_DT_3")
                    frmMainPFD.xuat_tien_luong_mong_coc()
                    Me.Close()
                Else
                    ' The txt and csv paths differ only in the final export call.
                    ' Create_Data_COC("") builds the table, and the table is wrapped in a new
                    ' DataSet because the export routines take a DataSet. Unlike the Excel and
                    ' AutoCAD paths, these leave the form open.
                    If Xuat_txt.Checked Then
                        Dim NewTable As DataTable
                        NewTable = Create_Data_COC("")
                        Dim NewDataset As DataSet
                        NewDataset = New DataSet()
                        NewDataset.Tables.Add(NewTable)
                        ExportDatasetTotxt(NewDataset)
                    Else
                        If Xuat_csv.Checked Then
                            Dim NewTable As DataTable
                            NewTable = Create_Data_COC("")
                            Dim NewDataset As DataSet
                            NewDataset = New DataSet()
                            NewDataset.Tables.Add(NewTable)
                            ExportDatasetTocsv(NewDataset)
                        Else
                            ' Reached when the foundation kind is chosen but no output format is
                            ' checked.
                            MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!") : Exit Sub
                        End If
                    End If
                End If
            End If
        Else
            ' Strip foundation kind. It reads XData_TL_MONGBANG, needs at least seventeen fields
            ' and fills TL_MB.xls.
            If rdo_mong_bang.Checked Then
                ' Same selection, transaction and error-handling flow as the pile foundation
                ' branch. Only the field list, the formulas and the target cells differ.
                If Xuat_excel.Checked Then
                    On Error Resume Next
                    Dim acCurEd As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                    Dim acSSPrompt As PromptSelectionResult = acCurEd.GetSelection()
                    Dim acSSet As SelectionSet
                    acSSet = acSSPrompt.Value
                    If acSSet.Count = 0 Then Return
                    Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                    Using tr As Transaction = db.TransactionManager.StartTransaction
                        For Each acSSObj As SelectedObject In acSSet
                            Dim ent As Entity = tr.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                            Select Case ent.GetType.Name
                                Case "Line"
                                    Dim acline As Line = ent
                                    Dim objPoly As DBObject = tr.GetObject(acline.ObjectId, OpenMode.ForRead)
                                    Dim rb As ResultBuffer
                                    ' The application name decides which lines count. A line
                                    ' tagged for another foundation kind returns Nothing here and
                                    ' is skipped.
                                    rb = objPoly.GetXDataForApplication(XData_TL_MONGBANG)
                                    If Not (rb Is Nothing) Then
                                        Err.Clear()

                                        Dim strData As String = ""
                                        For Each tv As TypedValue In rb
                                            If tv.TypeCode = 1000 Then
                                                strData = (tv.Value)
                                            End If
                                        Next
                                        Dim arr() As String
                                        arr = strData.Split("^")
                                        Dim Ln_block, Wn_block, Hgl_block, Ln_cotthep, Wn_cotthep, So_Thep_c_dai, Dk_Thep_c_dai, So_thep_ngang, Dk_thep_ngang, Lm_tt, Lp_dau As Decimal
                                        Dim Hbt_dem, Hc_dem, Wn_dem, Hd_dau, Hp_dau, Wd_dau As Decimal
                                        ' Every field except arr(9) and arr(16) is divided by
                                        ' 1000, converted to Double under the user's culture and
                                        ' stored as Decimal.
                                        Ln_block = arr(0) / 1000 : Wn_block = arr(1) / 1000 : Hgl_block = arr(2) / 1000 : Ln_cotthep = arr(3) / 1000
                                        Wn_cotthep = arr(4) / 1000 : So_Thep_c_dai = arr(5) / 1000 : Dk_Thep_c_dai = arr(6) / 1000 : So_thep_ngang = arr(7) / 1000
                                        ' Lm_tt is kept unscaled and is used below as a plain
                                        ' multiplier in ss9, ss10, ss19 and ss20.
                                        Dk_thep_ngang = arr(8) / 1000 : Lm_tt = CDbl(arr(9)) : Lp_dau = arr(10) / 1000 : Hbt_dem = arr(11) / 1000 : Hc_dem = arr(12) / 1000 : Wn_dem = arr(13) / 1000
                                        ' Wd_dau is also unscaled. It is written directly to B19
                                        ' and D18 without any formula.
                                        Hd_dau = arr(14) / 1000 : Hp_dau = arr(15) / 1000 : Wd_dau = CDbl(arr(16))
                                        ' A different template from the pile branch. Its cell
                                        ' layout must match the rows and columns written below.
                                        Dim myworkbook As String = Return_App_Path() & "Data\TL_MB.xls"

                                        ' nơi lưu tập tin mới:
                                        Dim dlgSave As New SaveFileDialog
                                        With dlgSave
                                            .Title = "Chọn nơi lưu..."
                                            .Filter = "Tập tin Excel (*.xls)|*.xls"
                                            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
                                        End With
                                        File.Copy(myworkbook, dlgSave.FileName, True)

                                        Dim oldCI As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
                                        Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")


                                        Dim excel As Object = CreateObject("Excel.Application")
                                        Dim wBook As Object = excel.Workbooks.Open(dlgSave.FileName)
                                        Dim wSheet As Object = wBook.Worksheets(1)
                                        ' Odd-numbered ss variables hold formula text and
                                        ' even-numbered ones hold the rounded results, except ss2,
                                        ' which is declared String. So D5 receives the text form
                                        ' of the rounded value, formatted under en-US.
                                        Dim ss1, ss2, ss3, ss5, ss7, ss9, ss11, ss13, ss15, ss17, ss19, ss21 As String
                                        Dim ss4, ss6, ss8, ss10, ss12, ss14, ss16, ss18, ss20, ss22 As Decimal
                                        ' Example: Wn_block 0.3, Ln_block 1.5, Hgl_block 0.2 and
                                        ' Ln_cotthep 0.8 give (2.0)*0.8*0.1. So ss1 becomes
                                        ' "(0.3+1.5+0.2)*0.8*0.1 = 0.16" and ss2 becomes 0.16.
                                        ss1 = "(" & Wn_block & "+" & Ln_block & "+" & Hgl_block & ")*" & Ln_cotthep & "*" & 0.1 & " = " & System.Math.Round((Wn_block + Ln_block + Hgl_block) * Ln_cotthep * 0.1, 3)
                                        ss2 = System.Math.Round((Wn_block + Ln_block + Hgl_block) * Ln_cotthep * 0.1, 3)
                                        ' ss3 and ss5 share the same doubled sum of four
                                        ' dimensions. They differ only in the multiplier: the
                                        ' fixed 0.1 versus So_Thep_c_dai.
                                        ss3 = 2 & "*(" & Wn_block & "+" & Ln_block & "+" & Hgl_block & "+" & Ln_cotthep & ")*" & 0.1 & " = " & System.Math.Round(2 * (Wn_block + Ln_block + Hgl_block + Ln_cotthep) * 0.1, 3)
                                        ss4 = System.Math.Round(2 * (Wn_block + Ln_block + Hgl_block + Ln_cotthep) * 0.1, 3)
                                        ss5 = 2 & "*(" & Wn_block & "+" & Ln_block & "+" & Hgl_block & "+" & Ln_cotthep & ")*" & So_Thep_c_dai & " = " & System.Math.Round(2 * (Wn_block + Ln_block + Hgl_block + Ln_cotthep) * So_Thep_c_dai, 3)
                                        ss6 = System.Math.Round(2 * (Wn_block + Ln_block + Hgl_block + Ln_cotthep) * So_Thep_c_dai, 3)
                                        ' The text prints Lp_dau/2 on both sides of Ln_block. The
                                        ' multiplier is So_thep_ngang minus So_Thep_c_dai minus
                                        ' Dk_Thep_c_dai, and it turns negative when the two
                                        ' subtracted values exceed So_thep_ngang. Example: 0.9 -
                                        ' 0.3 - 0.2 gives 0.4.
                                        ss7 = 2 & "*(" & Lp_dau / 2 & "+" & Ln_block & "+" & Lp_dau / 2 & "+" & Dk_thep_ngang & ")*" & (So_thep_ngang - So_Thep_c_dai - Dk_Thep_c_dai) & " = " & System.Math.Round(2 * (Lp_dau / 2 + Ln_block + Lp_dau / 2 + Dk_thep_ngang) * (So_thep_ngang - So_Thep_c_dai - Dk_Thep_c_dai), 3)
                                        ss8 = System.Math.Round(2 * (Lp_dau / 2 + Ln_block + Lp_dau / 2 + Dk_thep_ngang) * (So_thep_ngang - So_Thep_c_dai - Dk_Thep_c_dai), 3)
                                        ' Lm_tt multiplies the whole term. With Lm_tt 0, both the
                                        ' text result and ss10 are 0.
                                        ss9 = Lm_tt & "*" & 2 & "*(" & Lp_dau & "+" & Hbt_dem & ")*" & Hc_dem & " = " & System.Math.Round(Lm_tt * 2 * (Lp_dau + Hbt_dem) * Hc_dem, 3)
                                        ss10 = System.Math.Round(Lm_tt * 2 * (Lp_dau + Hbt_dem) * Hc_dem, 3)
                                        ss11 = 2 & "*(" & Wn_dem & "+" & Hd_dau & ")*" & Hp_dau & " = " & System.Math.Round(2 * (Wn_dem + Hd_dau) * Hp_dau, 3)
                                        ss12 = System.Math.Round(2 * (Wn_dem + Hd_dau) * Hp_dau, 3)
                                        ss13 = "(" & Wn_block & "+" & Ln_block & "+" & Hgl_block & ")*" & Ln_cotthep & "*" & So_Thep_c_dai & " = " & System.Math.Round((Wn_block + Ln_block + Hgl_block) * Ln_cotthep * So_Thep_c_dai, 3)
                                        ss14 = System.Math.Round((Wn_block + Ln_block + Hgl_block) * Ln_cotthep * So_Thep_c_dai, 3)
                                        ' Has the form h/6·(A1 + (a+c)(b+d) + A2), with
                                        ' Dk_Thep_c_dai as h. The middle factor adds Ln_block
                                        ' twice, once in the block sum and once beside Lp_dau, and
                                        ' the formula text mirrors that exactly.
                                        ss15 = Dk_Thep_c_dai & "/" & 6 & "*(" & Ln_cotthep & "*(" & Wn_block & "+" & Ln_block & "+" & Hgl_block & ")+(" & Ln_cotthep & "+" & Dk_thep_ngang & ")*(" & Wn_block & "+" & Ln_block & "+" & Hgl_block & "+" & Lp_dau & "+" & Ln_block & ")+" & Dk_thep_ngang & "*" & (Lp_dau + Ln_block) & ") = " & System.Math.Round((Dk_Thep_c_dai / 6) * (Ln_cotthep * (Wn_block + Ln_block + Hgl_block) + (Ln_cotthep + Dk_thep_ngang) * (Wn_block + Ln_block + Hgl_block + Lp_dau + Ln_block) + Dk_thep_ngang * (Lp_dau + Ln_block)), 3)
                                        ss16 = System.Math.Round((Dk_Thep_c_dai / 6) * (Ln_cotthep * (Wn_block + Ln_block + Hgl_block) + (Ln_cotthep + Dk_thep_ngang) * (Wn_block + Ln_block + Hgl_block + Lp_dau + Ln_block) + Dk_thep_ngang * (Lp_dau + Ln_block)), 3)
                                        ss17 = "(" & Lp_dau / 2 & "+" & Ln_block & "+" & Lp_dau / 2 & ")*" & Dk_thep_ngang & "*" & (So_thep_ngang - So_Thep_c_dai - Dk_Thep_c_dai) & " = " & System.Math.Round((Lp_dau / 2 + Ln_block + Lp_dau / 2) * Dk_thep_ngang * (So_thep_ngang - So_Thep_c_dai - Dk_Thep_c_dai), 3)
                                        ss18 = System.Math.Round((Lp_dau / 2 + Ln_block + Lp_dau / 2) * Dk_thep_ngang * (So_thep_ngang - So_Thep_c_dai - Dk_Thep_c_dai), 3)
                                        ss19 = Lm_tt & "*" & Lp_dau & "*" & Hbt_dem & "*" & Hc_dem & " = " & System.Math.Round(Lm_tt * Lp_dau * Hbt_dem * Hc_dem, 3)
                                        ss20 = System.Math.Round(Lm_tt * Lp_dau * Hbt_dem * Hc_dem, 3)
                                        ss21 = Wn_dem & "*" & Hd_dau & "*" & Hp_dau & " = " & System.Math.Round(Wn_dem * Hd_dau * Hp_dau, 3)
                                        ss22 = System.Math.Round(Wn_dem * Hd_dau * Hp_dau, 3)
                                        ' Formula texts go to column B on odd rows 6 to 17 of the
                                        ' first group, starting with this cell. The group total is
                                        ' written separately to D7.
                                        Set_Range_Value(wSheet, "B", 6, ss1)
                                        Set_Range_Value(wSheet, "D", 5, ss2)
                                        Set_Range_Value(wSheet, "B", 9, ss3)
                                        Set_Range_Value(wSheet, "B", 11, ss5)
                                        Set_Range_Value(wSheet, "B", 13, ss7)
                                        Set_Range_Value(wSheet, "B", 15, ss9)
                                        Set_Range_Value(wSheet, "B", 17, ss11)
                                        ' Adds five values that were each already rounded, so D7
                                        ' equals the sum of the displayed results. Example: 0.16 +
                                        ' 0.52 gives exactly 0.68, with no second rounding.
                                        Set_Range_Value(wSheet, "D", 7, ss4 + ss6 + ss8 + ss10 + ss12)
                                        ' The same unscaled Wd_dau goes to both B19 and D18, so
                                        ' the row shows the value as both expression and result.
                                        Set_Range_Value(wSheet, "B", 19, Wd_dau)
                                        Set_Range_Value(wSheet, "D", 18, Wd_dau)

                                        ' The second group fills B22 to B30 with the volume-style
                                        ' formulas ss13 to ss21.
                                        Set_Range_Value(wSheet, "B", 22, ss13)
                                        Set_Range_Value(wSheet, "B", 24, ss15)
                                        Set_Range_Value(wSheet, "B", 26, ss17)
                                        Set_Range_Value(wSheet, "B", 28, ss19)
                                        Set_Range_Value(wSheet, "B", 30, ss21)
                                        ' D20 sums the already-rounded even results of the second
                                        ' group, as D7 does for the first.
                                        Set_Range_Value(wSheet, "D", 20, ss14 + ss16 + ss18 + ss20 + ss22)
                                        wBook.Save()
                                        wBook.Close()
                                        excel.Quit()
                                        ' Restored before the error check, as in the pile branch.
                                        ' The order matters because Exit Sub after the message
                                        ' would otherwise leave en-US in place.
                                        System.Threading.Thread.CurrentThread.CurrentCulture = oldCI
                                        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Thông báo!") : Exit Sub
                                        Me.Close()
                                    End If
                            End Select
                        Next
                    End Using
                Else
                    ' The AutoCAD path prepares eight KL_DT_* entries, calls
                    ' xuat_tien_luong_mong_bang1 and closes the form.
                    If Xuat_autocad.Checked Then
                        KhoiTao("KL_DT_1") : KhoiTao("KL_DT_2") : KhoiTao("KL_DT_3") : KhoiTao("KL_DT_4")
                        KhoiTao("KL_DT_5") : KhoiTao("KL_DT_6") : KhoiTao("KL_DT_7") : KhoiTao("KL_DT_8")
                        xuat_tien_luong_mong_bang1() : Me.Close() : Exit Sub
                    Else
                        ' Same txt/csv pattern as the pile branch, fed by Create_Data_MBANG("").
                        ' The form stays open afterwards.
                        If Xuat_txt.Checked Then
                            Dim NewTable As DataTable
                            NewTable = Create_Data_MBANG("")
                            Dim NewDataset As DataSet
                            NewDataset = New DataSet()
                            NewDataset.Tables.Add(NewTable)
                            ExportDatasetTotxt(NewDataset)
                        Else
                            If Xuat_csv.Checked Then
                                Dim NewTable As DataTable
                                NewTable = Create_Data_MBANG("")
                                Dim NewDataset As DataSet
                                NewDataset = New DataSet()
                                NewDataset.Tables.Add(NewTable)
                                ExportDatasetTocsv(NewDataset)
                            Else
                                MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!") : Exit Sub
                            End If
                        End If
                    End If
                End If
            Else
                ' Pad foundation kind. It reads XData_mongdon and fills TL_MD.xls. Unlike the
                ' other two foundation branches, the fields are kept unscaled and divided by 1000
                ' inside each formula.
                If rdo_mong_don.Checked Then
                    If Xuat_excel.Checked Then
                        On Error Resume Next
                        Dim acCurEd As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                        Dim acSSPrompt As PromptSelectionResult = acCurEd.GetSelection()
                        Dim acSSet As SelectionSet
                        acSSet = acSSPrompt.Value
                        If acSSet.Count = 0 Then Return
                        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                        Using tr As Transaction = db.TransactionManager.StartTransaction
                            For Each acSSObj As SelectedObject In acSSet
                                Dim ent As Entity = tr.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                                Select Case ent.GetType.Name
                                    Case "Line"
                                        Dim acline As Line = ent
                                        Dim objPoly As DBObject = tr.GetObject(acline.ObjectId, OpenMode.ForRead)
                                        Dim rb As ResultBuffer
                                        ' Lines tagged with this application name supply at least
                                        ' nine fields.
                                        rb = objPoly.GetXDataForApplication(XData_mongdon)
                                        If Not (rb Is Nothing) Then
                                            Err.Clear()
                                            Dim strData As String = ""
                                            For Each tv As TypedValue In rb
                                                If tv.TypeCode = 1000 Then
                                                    strData = (tv.Value)
                                                End If
                                            Next
                                            Dim arr() As String
                                            arr = strData.Split("^")
                                            Dim Ds, b, Hs1, Hs2, k2, h3, h1, h2, k3 As Decimal
                                            ' All nine fields go through CDbl under the user's
                                            ' culture. A missing or non-numeric field leaves its
                                            ' variable at 0 and sets Err, which is reported after
                                            ' Excel quits.
                                            Ds = CDbl(arr(0)) : b = CDbl(arr(1)) : Hs1 = CDbl(arr(2)) : Hs2 = CDbl(arr(3)) : k2 = CDbl(arr(4)) : h3 = CDbl(arr(5)) : h1 = CDbl(arr(6)) : h2 = CDbl(arr(7)) : k3 = CDbl(arr(8))

                                            Dim myworkbook As String = Return_App_Path() & "Data\TL_MD.xls"

                                            ' nơi lưu tập tin mới:
                                            Dim dlgSave As New SaveFileDialog
                                            With dlgSave
                                                .Title = "Chọn nơi lưu..."
                                                .Filter = "Tập tin Excel (*.xls)|*.xls"
                                                If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
                                            End With
                                            File.Copy(myworkbook, dlgSave.FileName, True)

                                            Dim oldCI As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
                                            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")


                                            Dim excel As Object = CreateObject("Excel.Application")
                                            Dim wBook As Object = excel.Workbooks.Open(dlgSave.FileName)
                                            Dim wSheet As Object = wBook.Worksheets(1)
                                            ' Each dimension gets 2*Ds added before scaling.
                                            ' Example: b 1000, Hs1 1200 and Ds 100 give
                                            ' 1.2*1.4*0.1, so B6 gets "1.2*1.4*0.1 = 0.168" and D5
                                            ' gets 0.168.
                                            Set_Range_Value(wSheet, "B", 6, (b + 2 * Ds) / 1000 & "*" & (Hs1 + 2 * Ds) / 1000 & "*" & Ds / 1000 & " = " & System.Math.Round((b + 2 * Ds) / 1000 * (Hs1 + 2 * Ds) / 1000 * Ds / 1000, 3))
                                            Set_Range_Value(wSheet, "D", 5, System.Math.Round((b + 2 * Ds) / 1000 * (Hs1 + 2 * Ds) / 1000 * Ds / 1000, 3))
                                            ' B9 and B11 are doubled-perimeter-times-height terms
                                            ' built from (b, Hs1, Hs2) and (h1, h2, h3). D7 is
                                            ' their unrounded sum, rounded once.
                                            Set_Range_Value(wSheet, "B", 9, 2 & "*(" & b / 1000 & "+" & Hs1 / 1000 & ")*" & Hs2 / 1000 & " = " & System.Math.Round(2 * (b / 1000 + Hs1 / 1000) * Hs2 / 1000, 3))
                                            Set_Range_Value(wSheet, "B", 11, 2 & "*(" & h1 / 1000 & "+" & h2 / 1000 & ")*" & h3 / 1000 & " = " & System.Math.Round(2 * (h1 / 1000 + h2 / 1000) * h3 / 1000, 3))
                                            Set_Range_Value(wSheet, "D", 7, System.Math.Round(2 * (b / 1000 + Hs1 / 1000) * Hs2 / 1000 + 2 * (h1 / 1000 + h2 / 1000) * h3 / 1000, 3))
                                            ' B16 and B20 are plain products of three scaled
                                            ' dimensions. They are added into D14 together with
                                            ' the B18 term.
                                            Set_Range_Value(wSheet, "B", 16, b / 1000 & "*" & Hs1 / 1000 & "*" & Hs2 / 1000 & " = " & System.Math.Round(b / 1000 * Hs1 / 1000 * Hs2 / 1000, 3))
                                            Set_Range_Value(wSheet, "B", 20, h1 / 1000 & "*" & h2 / 1000 & "*" & h3 / 1000 & " = " & System.Math.Round(h1 / 1000 * h2 / 1000 * h3 / 1000, 3))
                                            ' Has the form k2/6·(a·b + (a+c)(b+d) + c·d), where a
                                            ' is b/1000 and b is Hs1/1000. Here c and d are h1 and
                                            ' h2 scaled, each plus 0.1. Example: h1 400 gives 0.5
                                            ' in the text.
                                            Set_Range_Value(wSheet, "B", 18, "(" & k2 / 1000 & "/" & 6 & ")*(" & b / 1000 & "*" & Hs1 / 1000 & "+(" & b / 1000 & "+" & (h1 / 1000 + 0.1) & ")*(" & Hs1 / 1000 & "+" & (h2 / 1000 + 0.1) & ")+" & (h1 / 1000 + 0.1) & "*" & (h2 / 1000 + 0.1) & ") = " & System.Math.Round(k2 / 1000 / 6 * (b / 1000 * Hs1 / 1000 + (b / 1000 + (h1 / 1000 + 0.1)) * (Hs1 / 1000 + (h2 / 1000 + 0.1)) + (h1 / 1000 + 0.1) * (h2 / 1000 + 0.1)), 3))
                                            ' D14 recomputes all three volume terms from the raw
                                            ' values and rounds once. It can therefore differ in
                                            ' the last digit from the sum of the three displayed
                                            ' results.
                                            Set_Range_Value(wSheet, "D", 14, System.Math.Round(b / 1000 * Hs1 / 1000 * Hs2 / 1000 + h1 / 1000 * h2 / 1000 * h3 / 1000 + k2 / 1000 / 6 * (b / 1000 * Hs1 / 1000 + (b / 1000 + (h1 / 1000 + 0.1)) * (Hs1 / 1000 + (h2 / 1000 + 0.1)) + (h1 / 1000 + 0.1) * (h2 / 1000 + 0.1)), 3))
                                            ' k3 is written unscaled to B13, with the same rounded
                                            ' value on both sides of "=".
                                            Set_Range_Value(wSheet, "B", 13, System.Math.Round(k3, 3) & " = " & System.Math.Round(k3, 3))
                                            ' The k3 result goes to D22 in this template, a
                                            ' different cell from the D12 used by the pile
                                            ' template.
                                            Set_Range_Value(wSheet, "D", 22, System.Math.Round(k3, 3))
                                            wBook.Save()
                                            wBook.Close()
                                            excel.Quit()
                                            System.Threading.Thread.CurrentThread.CurrentCulture = oldCI
                                            If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Thông báo!") : Exit Sub
                                            Me.Close()
                                        End If
                                End Select
                            Next
                        End Using
                    Else
                        If Xuat_autocad.Checked Then
                            KhoiTao("KL_DT_1") : KhoiTao("KL_DT_2") : KhoiTao("KL_DT_3")
                            Main_MongDon.xuat_tien_luong_mong_don() : Me.Close() : Exit Sub
                        Else
                            If Xuat_txt.Checked Then
                                Dim NewTable As DataTable
                                NewTable = Create_Data_DON("")
                                Dim NewDataset As DataSet
                                NewDataset = New DataSet()
                                NewDataset.Tables.Add(NewTable)
                                ExportDatasetTotxt(NewDataset)
                            Else
                                If Xuat_csv.Checked Then
                                    Dim NewTable As DataTable
                                    NewTable = Create_Data_DON("")
                                    Dim NewDataset As DataSet
                                    NewDataset = New DataSet()
                                    NewDataset.Tables.Add(NewTable)
                                    ExportDatasetTocsv(NewDataset)
                                Else
                                    MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!") : Exit Sub
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Column kind. Each format delegates to a routine without any XData reading
                    ' here. The Excel and AutoCAD paths close the form, while txt and csv use
                    ' Create_Data_COT("") and leave it open.
                    If rdo_cot.Checked Then
                        If Xuat_excel.Checked Then
                            ' E_COT carries out the whole Excel export for columns. This handler
                            ' only closes the form once it returns.
                            E_COT() : Me.Close() : Exit Sub
                        Else
                            If Xuat_autocad.Checked Then
                                ' The AutoCAD path for columns calls EX_ccb without preparing any
                                ' KhoiTao entries first.
                                EX_ccb() : Me.Close() : Exit Sub
                            Else
                                If Xuat_txt.Checked Then
                                    Dim NewTable As DataTable
                                    NewTable = Create_Data_COT("")
                                    Dim NewDataset As DataSet
                                    NewDataset = New DataSet()
                                    NewDataset.Tables.Add(NewTable)
                                    ExportDatasetTotxt(NewDataset)
                                Else
                                    If Xuat_csv.Checked Then
                                        Dim NewTable As DataTable
                                        NewTable = Create_Data_COT("")
                                        Dim NewDataset As DataSet
                                        NewDataset = New DataSet()
                                        NewDataset.Tables.Add(NewTable)
                                        ExportDatasetTocsv(NewDataset)
                                    Else
                                        MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!") : Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    Else
                        ' Beam kind. Its Excel and AutoCAD paths go through myCommand, and its txt
                        ' and csv paths use Create_Data_DAM("").
                        If rdo_dam.Checked Then
                            If Xuat_excel.Checked Then
                                ' The form closes after myCommand.E_DAM returns, as in the column
                                ' branch.
                                myCommand.E_DAM() : Me.Close() : Exit Sub
                            Else
                                If Xuat_autocad.Checked Then
                                    myCommand.EX_rcb1() : Me.Close() : Exit Sub
                                Else
                                    If Xuat_txt.Checked Then
                                        Dim NewTable As DataTable
                                        NewTable = Create_Data_DAM("")
                                        Dim NewDataset As DataSet
                                        NewDataset = New DataSet()
                                        NewDataset.Tables.Add(NewTable)
                                        ExportDatasetTotxt(NewDataset)
                                    Else
                                        If Xuat_csv.Checked Then
                                            Dim NewTable As DataTable
                                            NewTable = Create_Data_DAM("")
                                            Dim NewDataset As DataSet
                                            NewDataset = New DataSet()
                                            NewDataset.Tables.Add(NewTable)
                                            ExportDatasetTocsv(NewDataset)
                                        Else
                                            MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            ' Column-beam-slab kind. It reads XData_MAT_BANG_KET_CAU, needs at
                            ' least sixteen fields and fills TL_MBKC.xls.
                            If rdo_cot_dam_san.Checked Then
                                If Xuat_excel.Checked Then
                                    On Error Resume Next
                                    Dim acCurEd As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
                                    Dim acSSPrompt As PromptSelectionResult = acCurEd.GetSelection()
                                    Dim acSSet As SelectionSet
                                    acSSet = acSSPrompt.Value
                                    If acSSet.Count = 0 Then Return
                                    Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
                                    Using tr As Transaction = db.TransactionManager.StartTransaction
                                        For Each acSSObj As SelectedObject In acSSet
                                            Dim ent As Entity = tr.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                                            Select Case ent.GetType.Name
                                                Case "Line"
                                                    Dim acline As Line = ent
                                                    Dim objPoly As DBObject = tr.GetObject(acline.ObjectId, OpenMode.ForRead)
                                                    Dim rb As ResultBuffer
                                                    ' Only lines tagged with this application name are
                                                    ' used. All other selected lines are skipped without
                                                    ' any message.
                                                    rb = objPoly.GetXDataForApplication(XData_MAT_BANG_KET_CAU)
                                                    If Not (rb Is Nothing) Then
                                                        Err.Clear()
                                                        Dim strData As String = ""
                                                        For Each tv As TypedValue In rb
                                                            If tv.TypeCode = 1000 Then
                                                                strData = (tv.Value)
                                                            End If
                                                        Next
                                                        Dim arr() As String
                                                        arr = strData.Split("^")
                                                        Dim etx_MBKC, bt2_dam, htl_dam, hdam_phu, so_trung_tren_tiet_dien_dam, So_trung_dam_phu_tren_tiet_dien_dam, bt_dam_phu, hct_dam, Bt_Dam_Chinh, hd_Dam_chinh, B_mong, hd_sen_mong, hdd_Dam_chinh, Ld_dam_chinh, Ltt_dam_chinh, Hco_mong As Decimal

                                                        ' etx_MBKC is kept unscaled and is used below both
                                                        ' as a multiplier and as a divisor.
                                                        etx_MBKC = CDbl(arr(0)) : bt2_dam = arr(1) / 1000 : htl_dam = arr(2) / 1000 : hdam_phu = arr(3) / 1000
                                                        so_trung_tren_tiet_dien_dam = CDbl(arr(4)) : So_trung_dam_phu_tren_tiet_dien_dam = arr(5) / 1000 : bt_dam_phu = arr(6) / 1000 : hct_dam = arr(7) / 1000
                                                        ' Bt_Dam_Chinh and hdd_Dam_chinh are unscaled like
                                                        ' etx_MBKC, while their neighbours are divided by
                                                        ' 1000. The myworkbook declaration at the end of the
                                                        ' next line shares a line with the last field
                                                        ' assignment.
                                                        Bt_Dam_Chinh = CDbl(arr(8)) : hd_Dam_chinh = arr(9) / 1000 : B_mong = arr(10) / 1000 : hd_sen_mong = arr(11) / 1000 : hdd_Dam_chinh = CDbl(arr(12))
                                                        Ld_dam_chinh = arr(13) / 1000 : Ltt_dam_chinh = arr(14) / 1000 : Hco_mong = arr(15) / 1000 : Dim myworkbook As String = Return_App_Path() & "Data\TL_MBKC.xls"

                                                        ' nơi lưu tập tin mới:
                                                        Dim dlgSave As New SaveFileDialog
                                                        With dlgSave
                                                            .Title = "Chọn nơi lưu..."
                                                            .Filter = "Tập tin Excel (*.xls)|*.xls"
                                                            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
                                                        End With
                                                        File.Copy(myworkbook, dlgSave.FileName, True)

                                                        Dim oldCI As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
                                                        Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")

                                                        Dim excel As Object = CreateObject("Excel.Application")
                                                        Dim wBook As Object = excel.Workbooks.Open(dlgSave.FileName)
                                                        Dim wSheet As Object = wBook.Worksheets(1)

                                                        Dim so_trung_dam_phu As String
                                                        so_trung_dam_phu = etx_MBKC & "^" & bt2_dam & "^" & htl_dam & "^" & hdam_phu & "^" & so_trung_tren_tiet_dien_dam & "^" & _
                                                                            So_trung_dam_phu_tren_tiet_dien_dam & "^" & bt_dam_phu & "^" & hct_dam & "^" & Bt_Dam_Chinh & "^" & hd_Dam_chinh & "^" & B_mong & "^" & hd_sen_mong & "^" & hdd_Dam_chinh & "^" & Ld_dam_chinh & "^" & Ltt_dam_chinh & "^" & Hco_mong
                                                        Dim so_luongAs As Decimal
                                                        ' hdd_Dam_chinh / etx_MBKC is a Decimal division. If
                                                        ' etx_MBKC is 0, the division raises an error,
                                                        ' Resume Next skips the assignment and so_luongAs
                                                        ' stays 0. The error is then reported after Excel
                                                        ' quits, and the form stays open.
                                                        so_luongAs = System.Math.Round(hdd_Dam_chinh / etx_MBKC * Ld_dam_chinh * 2 * (Ltt_dam_chinh + Hco_mong) - etx_MBKC * hdam_phu * 2 * (Ltt_dam_chinh + Hco_mong), 3)
                                                        Dim dam_chinh_chth As String
                                                        dam_chinh_chth = (hdd_Dam_chinh / etx_MBKC) & "*" & Ld_dam_chinh & "*" & 2 & "*(" & Ltt_dam_chinh & "+" & Hco_mong & ")-" & etx_MBKC & "*" & hdam_phu & "*" & 2 & "*(" & Ltt_dam_chinh & "+" & Hco_mong & ")" & " = " & so_luongAs

                                                        Dim chieu_dai_cau_tao_dam_phu As Decimal
                                                        ' Two added section terms minus an
                                                        ' hdd_Dam_chinh-weighted perimeter term. The result
                                                        ' is rounded here, and that rounded value is what
                                                        ' ss_chieu_dai_cau_tao_dam_phu displays after "=".
                                                        chieu_dai_cau_tao_dam_phu = System.Math.Round(Bt_Dam_Chinh * hd_Dam_chinh * (B_mong + 2 * hd_sen_mong) + so_trung_tren_tiet_dien_dam * So_trung_dam_phu_tren_tiet_dien_dam * (bt_dam_phu + 2 * hct_dam) - hdd_Dam_chinh * (hct_dam * 2 * (Ltt_dam_chinh + Hco_mong)), 3)

                                                        Dim ss_chieu_dai_cau_tao_dam_phu As String
                                                        ss_chieu_dai_cau_tao_dam_phu = Bt_Dam_Chinh & "*" & hd_Dam_chinh & "*(" & B_mong & "+" & 2 & "*" & hd_sen_mong & ")+" & so_trung_tren_tiet_dien_dam & "*" & So_trung_dam_phu_tren_tiet_dien_dam & "*(" & bt_dam_phu & "+" & 2 & "*" & hct_dam & ")-" & hdd_Dam_chinh & "*(" & hct_dam & "*" & 2 & "*(" & Ltt_dam_chinh & "+" & Hco_mong & ")) = " & chieu_dai_cau_tao_dam_phu

                                                        Dim Hct_dam_phu As Decimal
                                                        ' Everything inside the parentheses is multiplied by
                                                        ' etx_MBKC. The term hdd_Dam_chinh / etx_MBKC *
                                                        ' Ltt_dam_chinh * Hco_mong therefore ends up roughly
                                                        ' as hdd_Dam_chinh*Ltt_dam_chinh*Hco_mong once
                                                        ' expanded.
                                                        Hct_dam_phu = System.Math.Round(etx_MBKC * (bt2_dam * htl_dam + 2 * hdam_phu * (bt2_dam + htl_dam) - hdd_Dam_chinh / etx_MBKC * Ltt_dam_chinh * Hco_mong - Bt_Dam_Chinh * hd_Dam_chinh * B_mong - so_trung_tren_tiet_dien_dam * So_trung_dam_phu_tren_tiet_dien_dam * bt_dam_phu), 3)
                                                        Dim ss_Hct_dam_phu As String
                                                        ss_Hct_dam_phu = etx_MBKC & "*(" & bt2_dam & "*" & htl_dam & "+" & 2 & "*" & hdam_phu & "*(" & bt2_dam & "+" & htl_dam & ")-" & hdd_Dam_chinh / etx_MBKC & "*" & Ltt_dam_chinh & "*" & Hco_mong & "-" & Bt_Dam_Chinh & "*" & hd_Dam_chinh & "*" & B_mong & "-" & so_trung_tren_tiet_dien_dam & "*" & So_trung_dam_phu_tren_tiet_dien_dam & "*" & bt_dam_phu & ") = " & Hct_dam_phu

                                                        Dim Hct_dam_chinh As Decimal
                                                        ' Adds the three already-rounded parts, so D5 equals
                                                        ' the sum of the numbers shown at the end of the B7,
                                                        ' B9 and B11 texts. Example: 1.25 + 0.4 + 2.1 gives
                                                        ' 3.75.
                                                        Hct_dam_chinh = so_luongAs + chieu_dai_cau_tao_dam_phu + Hct_dam_phu

                                                        Dim Hct_dam_phu_ngang As Decimal
                                                        ' Uses the same hdd_Dam_chinh / etx_MBKC factor as
                                                        ' so_luongAs, so a zero etx_MBKC fails here too and
                                                        ' leaves the value at 0.
                                                        Hct_dam_phu_ngang = System.Math.Round(hdd_Dam_chinh / etx_MBKC * (Ld_dam_chinh * Ltt_dam_chinh * Hco_mong - etx_MBKC * hdam_phu * Ltt_dam_chinh * Hco_mong), 3)
                                                        Dim ss_Hct_dam_phu_ngang As String : ss_Hct_dam_phu_ngang = (hdd_Dam_chinh / etx_MBKC) & "*(" & Ld_dam_chinh & "*" & Ltt_dam_chinh & "*" & Hco_mong & "-" & etx_MBKC & "*" & hdam_phu & "*" & Ltt_dam_chinh & "*" & Hco_mong & ") = " & Hct_dam_phu_ngang

                                                        Dim Hct_dam_sen_mong As Decimal
                                                        ' Unlike Hct_dam_phu, the subtracted hdd_Dam_chinh
                                                        ' term sits outside the etx_MBKC multiplier. The
                                                        ' text built in the next statement places it outside
                                                        ' the parentheses too.
                                                        Hct_dam_sen_mong = System.Math.Round(etx_MBKC * (Bt_Dam_Chinh * hd_Dam_chinh * B_mong * hd_sen_mong + so_trung_tren_tiet_dien_dam * So_trung_dam_phu_tren_tiet_dien_dam * bt_dam_phu * hct_dam) - hdd_Dam_chinh * hct_dam * Ltt_dam_chinh * Hco_mong, 3)
                                                        Dim ss_Hct_dam_sen_mong As String
                                                        ss_Hct_dam_sen_mong = etx_MBKC & "*((" & Bt_Dam_Chinh & "*" & hd_Dam_chinh & "*" & B_mong & "*" & hd_sen_mong & ")+(" & so_trung_tren_tiet_dien_dam & "*" & So_trung_dam_phu_tren_tiet_dien_dam & "*" & bt_dam_phu & "*" & hct_dam & "))-(" & hdd_Dam_chinh & "*" & hct_dam & "*" & Ltt_dam_chinh & "*" & Hco_mong & ") = " & Hct_dam_sen_mong

                                                        Dim Hct_bo_sung As Decimal
                                                        ' Product of four values with one rounding. Example:
                                                        ' etx_MBKC 2 with 0.3, 0.5 and 0.1 gives 0.03.
                                                        Hct_bo_sung = System.Math.Round(etx_MBKC * bt2_dam * htl_dam * hdam_phu, 3)
                                                        Dim ss_Hct_bo_sung As String
                                                        ss_Hct_bo_sung = etx_MBKC & "*" & bt2_dam & "*" & htl_dam & "*" & hdam_phu & " = " & Hct_bo_sung

                                                        Dim Hct_dam_phu_tong As Decimal
                                                        ' Like Hct_dam_chinh, this is the sum of three
                                                        ' rounded parts. It is written to D12 for the second
                                                        ' group.
                                                        Hct_dam_phu_tong = Hct_dam_phu_ngang + Hct_dam_sen_mong + Hct_bo_sung

                                                        ' The first group uses B7, B9, B11 and D5, and the
                                                        ' second uses B14, B16, B18 and D12. Each text cell
                                                        ' ends with the same rounded number that feeds the
                                                        ' group total.
                                                        Set_Range_Value(wSheet, "B", 7, dam_chinh_chth)
                                                        Set_Range_Value(wSheet, "B", 9, ss_chieu_dai_cau_tao_dam_phu)
                                                        Set_Range_Value(wSheet, "B", 11, ss_Hct_dam_phu)
                                                        ' Hct_dam_chinh is a Decimal, so D5 receives a
                                                        ' number rather than text.
                                                        Set_Range_Value(wSheet, "D", 5, Hct_dam_chinh)
                                                        Set_Range_Value(wSheet, "B", 14, ss_Hct_dam_phu_ngang)
                                                        Set_Range_Value(wSheet, "B", 16, ss_Hct_dam_sen_mong)
                                                        Set_Range_Value(wSheet, "B", 18, ss_Hct_bo_sung)
                                                        Set_Range_Value(wSheet, "D", 12, Hct_dam_phu_tong)
                                                        ' Rows 21 to 25 and D19 repeat the first group's
                                                        ' strings and total unchanged. The template
                                                        ' therefore shows the same figures in two places.
                                                        Set_Range_Value(wSheet, "B", 21, dam_chinh_chth)
                                                        Set_Range_Value(wSheet, "B", 23, ss_chieu_dai_cau_tao_dam_phu)
                                                        Set_Range_Value(wSheet, "B", 25, ss_Hct_dam_phu)
                                                        Set_Range_Value(wSheet, "D", 19, Hct_dam_chinh)


                                                        wBook.Save()
                                                        wBook.Close()
                                                        excel.Quit()
                                                        System.Threading.Thread.CurrentThread.CurrentCulture = oldCI
                                                        If Err.Number <> 0 Then MsgBox(Err.Description, MsgBoxStyle.Critical, "Thông báo!") : Exit Sub
                                                        Me.Close()
                                                    End If
                                            End Select
                                        Next
                                    End Using
                                Else
                                    ' The AutoCAD path prepares a single KL_MAT_BANG_KET_CAU
                                    ' entry, calls xuat_tien_luong_MBKC and closes the form.
                                    If Xuat_autocad.Checked Then
                                        KhoiTao("KL_MAT_BANG_KET_CAU") : xuat_tien_luong_MBKC() : Me.Close()
                                    Else
                                        ' Same txt/csv pattern as the other kinds, fed by
                                        ' Create_Data_MBKC_OK(""). The form stays open.
                                        If Xuat_txt.Checked Then
                                            Dim NewTable As DataTable
                                            NewTable = Create_Data_MBKC_OK("")
                                            Dim NewDataset As DataSet
                                            NewDataset = New DataSet()
                                            NewDataset.Tables.Add(NewTable)
                                            ExportDatasetTotxt(NewDataset)
                                        Else
                                            If Xuat_csv.Checked Then
                                                Dim NewTable As DataTable
                                                NewTable = Create_Data_MBKC_OK("")
                                                Dim NewDataset As DataSet
                                                NewDataset = New DataSet()
                                                NewDataset.Tables.Add(NewTable)
                                                ExportDatasetTocsv(NewDataset)
                                            Else
                                                MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                ' For the two remaining kinds, only an information message is
                                ' shown for every format choice, and the form stays open.
                                If rdo_thang_bo.Checked Then
                                    MsgBox("Tính năng sẽ được cập nhật sau...", MsgBoxStyle.Information, "Thông báo!")
                                Else
                                    If rdo_be_cac_loai.Checked Then
                                        MsgBox("Tính năng sẽ được cập nhật sau...", MsgBoxStyle.Information, "Thông báo!")
                                    Else
                                        ' Reached when no structure radio is checked at all.
                                        MsgBox("Chưa có thông tin...", MsgBoxStyle.Information, "Thông báo!")
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

End Class

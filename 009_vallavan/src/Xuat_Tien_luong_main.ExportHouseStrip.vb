' Exports data-set tables to comma-separated text files and restores the form's saved settings
' when it loads. It also defines an AutoCAD command for strip footings: it reads dimension fields
' from XData on the selected lines and computes rounded quantities, each paired with a readable
' formula string. It then asks for an insertion point and passes everything to a table-drawing
' routine. The data moves from selection to XData string, then to scaled decimals, then to
' quantities and formulas, then to two totals and finally to the drawing call.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

#Region "đê´u đa´"

    ''' <summary>
    ''' Builds one line per row from every table in the set, joining ItemArray fields with commas,
    ''' and writes it to a user-chosen .txt file; tables follow one another with no header or
    ''' separator, and values containing commas are not quoted.
    ''' </summary>
    Private Sub ExportDatasetTotxt(ByVal MyDataSet As System.Data.DataSet)
        Dim MyDataTable As System.Data.DataTable
        Dim MyBuilder As New System.Text.StringBuilder
        Dim InitialFlag As Boolean = True
        Dim ChooseFile As New Windows.Forms.SaveFileDialog
        With ChooseFile
            .Title = "Chọn nơi lưu..."
            .Filter = "Tập tin Excel (*.txt)|*.txt"
        End With
        ' Cancelling returns before the StreamWriter is created, so no file is touched.
        If ChooseFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim SWriter As New StreamWriter(ChooseFile.FileName)

        Try
            For Each MyDataTable In MyDataSet.Tables
                For Each MyDataRow As System.Data.DataRow In MyDataTable.Rows
                    ' Reset for each row so commas go only between fields, e.g. fields 1, "a", 2
                    ' give "1,a,2".
                    InitialFlag = True
                    For Each MyField In MyDataRow.ItemArray
                        If Not InitialFlag Then
                            MyBuilder.Append(",")
                        End If
                        MyBuilder.Append(MyField.ToString)
                        InitialFlag = False
                    Next
                    MyBuilder.Append(Environment.NewLine)
                Next
            Next
        Catch oExcept As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(oExcept.Message)
        End Try
        ' The whole text is built in memory and written in one call; WriteLine adds one more line
        ' break after the last row's own.
        SWriter.WriteLine(MyBuilder.ToString)
        SWriter.Close()
    End Sub
    ''' <summary>
    ''' Same routine as the .txt export except for the dialog filter; the output is comma-separated
    ''' in both.
    ''' </summary>
    Private Sub ExportDatasetTocsv(ByVal MyDataSet As System.Data.DataSet)
        Dim MyDataTable As System.Data.DataTable
        Dim MyBuilder As New System.Text.StringBuilder
        Dim InitialFlag As Boolean = True
        Dim ChooseFile As New Windows.Forms.SaveFileDialog
        With ChooseFile
            .Title = "Chọn nơi lưu..."
            .Filter = "Tập tin Excel (*.csv)|*.csv"
        End With
        If ChooseFile.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        Dim SWriter As New StreamWriter(ChooseFile.FileName)

        Try
            For Each MyDataTable In MyDataSet.Tables
                For Each MyDataRow As System.Data.DataRow In MyDataTable.Rows
                    InitialFlag = True
                    For Each MyField In MyDataRow.ItemArray
                        If Not InitialFlag Then
                            MyBuilder.Append(",")
                        End If
                        MyBuilder.Append(MyField.ToString)
                        InitialFlag = False
                    Next
                    MyBuilder.Append(Environment.NewLine)
                Next
            Next
        Catch oExcept As Autodesk.AutoCAD.Runtime.Exception
            MsgBox(oExcept.Message)
        End Try
        SWriter.WriteLine(MyBuilder.ToString)
        SWriter.Close()
    End Sub

    Private Sub Xuat_Tien_luong_main_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Restores the form's saved settings from the named key when the form opens.
        Call RegistryHelper_lanhto.LoadAllSettings("sxCAD\xuat_tien_luong", Me)
    End Sub

#End Region
#Region "móng băng nhà dân"


    ''' <summary>
    ''' Command entry point; it forwards to the shared routine, which needs no form instance.
    ''' </summary>
    <CommandMethod("XUATTLMONGBANG1")> Public Sub Xuat_Tien_luong_Mong_bang11()
        xuat_tien_luong_mong_bang1()
    End Sub

    Public Shared Sub xuat_tien_luong_mong_bang1()
        ' With Resume Next a failing step, such as a missing or non-numeric XData field, is
        ' skipped and the variable it would set keeps its earlier value, zero if never set.
        On Error Resume Next
        Dim Kc1, Kc2, Kc3, Kc4, Ksi_m, Kb1, Kc11, Kb, h, Kb2, Ht, Hh1, Hh2, Hh3, Hh4, Kb3 As Decimal
        Dim Str_vd1 As Decimal
        Dim Mt_formula, Mt As String
        Dim Ttc_formula As String
        Dim Ttc As Decimal
        Dim Tm1_formula As String
        Dim Tm1 As Decimal
        Dim Sm1x12_formula As String
        Dim Sm1x12 As Decimal
        Dim Sm2x1_formula As String
        Dim Sm2x1 As Decimal
        Dim Sm3x1_formula As String
        Dim Sm3x1 As Decimal
        Dim Sm5x0_formula As String
        Dim Sm5x0 As Decimal
        Dim Sm8x1_formula As String
        Dim Sm8x1 As Decimal
        Dim Sm9x1_formula As String
        Dim Sm9x1 As Decimal
        Dim Sm16x1_formula As String
        Dim Sm16x1 As Decimal
        Dim Sm13x1_formula As String
        Dim Sm13x1 As Decimal
        Dim Ttc_coc, Tm1_coc As String
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        Dim selection As PromptSelectionResult = ed.GetSelection
        Dim sSet As SelectionSet = selection.Value
        If sSet.Count = 0 Then
            Exit Sub
        End If
        Dim db As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        Using tr As Transaction = db.TransactionManager.StartTransaction
            For Each stObj As SelectedObject In sSet
                Dim en As Entity = tr.GetObject(stObj.ObjectId, OpenMode.ForRead)
                ' Only Line entities are read. Each line carrying the data overwrites the same
                ' variables, so with several selected the last one read decides the result.
                If en.GetType.Name = "Line" Then
                    Dim ln As Line = CType(en, Line)
                    Dim lineObject As DBObject = tr.GetObject(ln.ObjectId, OpenMode.ForRead)
                    Dim lineBuffer As ResultBuffer = lineObject.GetXDataForApplication(mdl_mongdon.XData_TL_MONGBANG)
                    If lineBuffer IsNot Nothing Then
                        Dim NoiDung As String = ""
                        For Each item2 As TypedValue In lineBuffer
                            ' Keeps the last string (type 1000) entry; its fields are separated by
                            ' "^".
                            If item2.TypeCode = 1000 Then NoiDung = item2.Value
                        Next

                        Dim arrContents() As String = NoiDung.Split("^")

                        ' Stored values are millimetres and become metres here, e.g. "1200" gives
                        ' 1.2.
                        Kc1 = CDbl(arrContents(0)) / 1000
                        Kc2 = CDbl(arrContents(1)) / 1000
                        Kc3 = CDbl(arrContents(2)) / 1000
                        Kc4 = CDbl(arrContents(3)) / 1000
                        Ksi_m = CDbl(arrContents(4)) / 1000
                        Kb1 = CDbl(arrContents(5)) / 1000
                        Kc11 = CDbl(arrContents(6)) / 1000
                        Kb = CDbl(arrContents(7)) / 1000
                        h = CDbl(arrContents(8)) / 1000
                        ' Kb2 is not scaled; it acts as a plain multiplier in Sm2x1 and Sm16x1.
                        Kb2 = CDbl(arrContents(9))
                        Ht = CDbl(arrContents(10)) / 1000
                        Hh1 = CDbl(arrContents(11)) / 1000
                        Hh2 = CDbl(arrContents(12)) / 1000
                        Hh3 = CDbl(arrContents(13)) / 1000
                        Hh4 = CDbl(arrContents(14)) / 1000
                        Kb3 = CDbl(arrContents(15)) / 1000
                        ' Str_vd1 reads the same field as Kb3 but unscaled, e.g. "200" gives Kb3 =
                        ' 0.2 and Str_vd1 = 200.
                        Str_vd1 = CDbl(arrContents(15))
                    End If
                End If
            Next
        End Using
        ' Each quantity is kept both as text "expression = result" and as the rounded number.
        ' Example: Kc2 = 0.5, Kc1 = 1, Kc3 = 0.5, Kc4 = 0.8 gives "(0.5+1+0.5)*0.8*0.1 = 0.16".
        ' Numbers become text in the current culture, so the decimal separator may be a comma.
        Mt_formula = "(" & Kc2 & "+" & Kc1 & "+" & Kc3 & ")*" & Kc4 & "*" & 0.1 & " = " & Math.Round(((Kc2 + Kc1 + Kc3) * Kc4) * 0.1, 3)
        Mt = Math.Round(((Kc2 + Kc1 + Kc3) * Kc4) * 0.1, 3)
        Ttc_formula = 2 & "*(" & Kc2 & "+" & Kc1 & "+" & Kc3 & "+" & Kc4 & ")*" & 0.1 & " = " & Math.Round(2 * (Kc2 + Kc1 + Kc3 + Kc4) * 0.1, 3)
        Ttc = Math.Round(2 * (Kc2 + Kc1 + Kc3 + Kc4) * 0.1, 3)
        Tm1_formula = 2 & "*(" & Kc2 & "+" & Kc1 & "+" & Kc3 & "+" & Kc4 & ")*" & Kb1 & " = " & Math.Round(2 * (Kc2 + Kc1 + Kc3 + Kc4) * Kb1, 3)
        Tm1 = Math.Round(2 * (Kc2 + Kc1 + Kc3 + Kc4) * Kb1, 3)
        ' Ht/2 + Kc1 + Ht/2 equals Ht + Kc1. The length Kb - Kb1 - Kc11 is what remains of Kb, and
        ' it turns negative if Kb1 + Kc11 exceeds Kb.
        Sm1x12_formula = 2 & "*(" & Ht / 2 & "+" & Kc1 & "+" & Ht / 2 & "+" & h & ")*" & (Kb - Kb1 - Kc11) & " = " & Math.Round(2 * (Ht / 2 + Kc1 + Ht / 2 + h) * (Kb - Kb1 - Kc11), 3)
        Sm1x12 = Math.Round(2 * (Ht / 2 + Kc1 + Ht / 2 + h) * (Kb - Kb1 - Kc11), 3)
        Sm2x1_formula = Kb2 & "*" & 2 & "*(" & Ht & "+" & Hh1 & ")*" & Hh2 & " = " & Math.Round(Kb2 * 2 * (Ht + Hh1) * Hh2, 3)
        Sm2x1 = Math.Round(Kb2 * 2 * (Ht + Hh1) * Hh2, 3)
        Sm3x1_formula = 2 & "*(" & Hh3 & "+" & Hh4 & ")*" & Kb3 & " = " & Math.Round(2 * (Hh3 + Hh4) * Kb3, 3)
        Sm3x1 = Math.Round(2 * (Hh3 + Hh4) * Kb3, 3)
        Sm5x0_formula = "(" & Kc2 & "+" & Kc1 & "+" & Kc3 & ")*" & Kc4 & "*" & Kb1 & " = " & Math.Round(((Kc2 + Kc1 + Kc3) * Kc4) * Kb1, 3)
        Sm5x0 = Math.Round(((Kc2 + Kc1 + Kc3) * Kc4) * Kb1, 3)
        ' Prismoid volume with height Kc11, bottom Kc4 by (Kc2+Kc1+Kc3), top h by (Ht+Kc1), and
        ' middle term (a1+a2)(b1+b2). E.g. Kc11 = 0.3, bottom 0.8 by 2, top 0.2 by 1.2:
        ' 0.05*(1.6+3.2+0.24) = 0.252.
        Sm8x1_formula = Kc11 & "/" & 6 & "*(" & Kc4 & "*(" & Kc2 & "+" & Kc1 & "+" & Kc3 & ")+(" & Kc4 & "+" & h & ")*(" & Kc2 & "+" & Kc1 & "+" & Kc3 & "+" & Ht & "+" & Kc1 & ")+" & h & "*" & (Ht + Kc1) & ") = " & Math.Round((Kc11 / 6) * ((Kc4 * (Kc2 + Kc1 + Kc3)) + ((Kc4 + h) * (Kc2 + Kc1 + Kc3 + Ht + Kc1)) + (h * (Ht + Kc1))), 3)
        Sm8x1 = Math.Round((Kc11 / 6) * ((Kc4 * (Kc2 + Kc1 + Kc3)) + ((Kc4 + h) * (Kc2 + Kc1 + Kc3 + Ht + Kc1)) + (h * (Ht + Kc1))), 3)
        Sm9x1_formula = "(" & Ht / 2 & "+" & Kc1 & "+" & Ht / 2 & ")*" & h & "*" & (Kb - Kb1 - Kc11) & " = " & Math.Round(((Ht / 2 + Kc1 + Ht / 2) * h) * (Kb - Kb1 - Kc11), 3)
        Sm9x1 = Math.Round(((Ht / 2 + Kc1 + Ht / 2) * h) * (Kb - Kb1 - Kc11), 3)
        Sm16x1_formula = Kb2 & "*" & Ht & "*" & Hh1 & "*" & Hh2 & " = " & Math.Round(Kb2 * Ht * Hh1 * Hh2, 3)
        Sm16x1 = Math.Round(Kb2 * Ht * Hh1 * Hh2, 3)
        Sm13x1_formula = Hh3 & "*" & Hh4 & "*" & Kb3 & " = " & Math.Round(Hh3 * Hh4 * Kb3, 3)
        Sm13x1 = Math.Round(Hh3 * Hh4 * Kb3, 3)
        ' Both totals are Decimal sums converted implicitly to strings. The first adds Ttc through
        ' Sm3x1, the second Sm5x0 through Sm13x1.
        Ttc_coc = Ttc + Tm1 + Sm1x12 + Sm2x1 + Sm3x1
        Tm1_coc = Sm5x0 + Sm8x1 + Sm9x1 + Sm16x1 + Sm13x1

        ' Prompts for the table position; the next call reads mdl_mongdon.pt, so this prompt must
        ' come first.
        mdl_mongdon.ChonDiemChen(Point3d.Origin, mdl_mongdon.pt, {"Chọn vị trí đặt bảng dự toán móng băng"})
        ' Str_vd1 fills two argument positions.
        Call xuat_tien_luong_ra_cad.EX_DT_TL_MB1(mdl_mongdon.pt.X, mdl_mongdon.pt.Y, 11, "MÓNG BĂNG", Mt_formula, Mt, Ttc_formula, Tm1_formula, Sm1x12_formula, Sm2x1_formula, Sm3x1_formula, Ttc_coc, Str_vd1, Str_vd1, Sm5x0_formula, Sm8x1_formula, Sm9x1_formula, Sm16x1_formula, Sm13x1_formula, Tm1_coc)
    End Sub
#End Region
End Class

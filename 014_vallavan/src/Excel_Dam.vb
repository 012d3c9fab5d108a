' Reads numbers stored as extended data on selected AutoCAD lines and writes quantities computed
' from them into a copy of an Excel template. The form's Load handler asks for a selection and
' opens each selected Line in a read-only transaction. It takes the last string item of the line's
' XData_DAM extended data and splits it on '^' into a numeric record. For each such record the
' user picks a save path, the template is copied there, and Excel is started through late-bound
' COM. Set_Range_Value then fills fixed cells of the first worksheet with formula text and rounded
' results, after which the workbook is saved or discarded. The remaining handlers open link values
' when a picture is clicked and enlarge pictures on hover, all sharing one stored size field.
Imports System.IO
Imports System.Threading
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Acts as a form: its work is driven from its own Load event, and it closes itself after a
''' workbook has been handled, while the picture controls' events drive the link and hover handlers.
''' </summary>
Public Class Excel_Dam
    ''' <summary>
    ''' Writes tValue into one cell of a worksheet passed as Object, so every member lookup happens
    ''' at run time and a bad sheet or column label raises its error only here.
    ''' </summary>
    Public Sub Set_Range_Value(ByVal tSheet As Object, ByVal Column_Label As String, ByVal Row_Num As Integer, ByVal tValue As Object)
        ' The A1 address is built by joining the column letters and the row number, so ("B", 6)
        ' targets cell B6.
        Dim tRange As String = Column_Label & Row_Num
        Dim tRange_obj = tSheet.Range(tRange)
        tRange_obj.Value = tValue
    End Sub
    Private Sub Excel_Dam_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' With this statement, every runtime error in the handler skips the failing statement and
        ' execution goes on with the next one. The Err object keeps the last error, and the check
        ' before saving reads it. A failed conversion therefore leaves its variable at the type's
        ' default of zero instead of stopping the handler.
        On Error Resume Next
        ' The editor of the active drawing is used, so the selection comes from whichever document
        ' is current when the form loads.
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' GetSelection is synchronous, so the form's loading waits here until the user ends the
        ' selection.
        Dim psr As PromptSelectionResult = ed.GetSelection()
        Dim sset As SelectionSet = psr.Value
        ' An empty selection leaves before any transaction starts, so this code writes nothing and
        ' does not close the form.
        If sset.Count = 0 Then
            Exit Sub
        Else
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' All entity reads happen in this one transaction. Nothing calls Commit, so disposing
            ' it at End Using aborts it, which loses nothing because objects are only opened for
            ' read.
            Using trans As Transaction = doc.Database.TransactionManager.StartTransaction()
                For Each acSSObj As SelectedObject In sset
                    ' Every selected object is opened read-only as an Entity, and nothing in this
                    ' loop changes the drawing.
                    Dim acEnt As Entity = trans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                    ' The test compares the runtime type's short name exactly, so only plain Line
                    ' entities pass; other entity kinds, including classes derived from Line, are
                    ' skipped.
                    If acEnt.[GetType]().Name = "Line" Then
                        Dim acLin As Line = acEnt
                        Dim acObj = trans.GetObject(acLin.ObjectId, OpenMode.ForRead)
                        ' Only lines carrying extended data under the XData_DAM application name
                        ' go further, because AutoCAD returns Nothing when an entity has no data
                        ' for that name.
                        Dim tData As ResultBuffer = acObj.GetXDataForApplication(XData_DAM)
                        If tData IsNot Nothing Then
                            ' Clearing here makes the Err.Number check before saving reflect only
                            ' errors raised while this line is handled, not errors from the
                            ' selection step or from an earlier line.
                            Err.Clear()
                            Dim tstr As String = ""
                            ' Every item with type code 1000, an ASCII string in extended data,
                            ' overwrites tstr, so the last such item wins; if there is none, tstr
                            ' stays empty.
                            For Each item In tData
                                If item.TypeCode = 1000 Then
                                    tstr = item.Value
                                End If
                            Next

                            ''123^5^12^4^3
                            Dim XtermArray() As String
                            ' The fields are used as follows: index 0 is D, index 1 the branch
                            ' number xX, index 2 the length, and from index 3 on pairs of values.
                            ' Branch n reads up to index 2n+2, so its record needs 2n+3 fields. An
                            ' empty tstr splits into one empty field, so the reads of index 1
                            ' onward fail and, under Resume Next, leave xX and L at zero. No
                            ' branch then matches, and the Err check closes the copy unsaved.
                            XtermArray = Split(tstr, "^")
                            ' These three conversions run before the culture switch below, so D,
                            ' xX and L are parsed with the thread's culture at that moment. The
                            ' fields read inside the branches are parsed under en-US.
                            Dim D As Decimal = XtermArray(0)
                            Dim xX As Decimal = XtermArray(1)
                            ' Dividing by 1000 rescales the stored value; for example, a field of
                            ' 3000 gives L = 3. The string is converted to Double for the
                            ' division, and the result is converted to Decimal on assignment.
                            Dim L As Decimal = XtermArray(2) / 1000
                            ' The template path is formed by appending a relative folder and file
                            ' name to the text Return_App_Path returns, with no separator added
                            ' between them.
                            Dim tFile As String = Return_App_Path() & "Data\TL_DAM.xls"

                            ' Each qualifying line that reaches this point gets its own save
                            ' dialog and its own output file.
                            Dim sf As New SaveFileDialog()
                            With sf
                                .Title = "Chọn nơi lưu..."
                                ' set filters - this can be done in properties as well
                                .Filter = "Tập tin Excel (*.xls)|*.xls"
                                ' Any result other than Cancel counts as acceptance, not just OK.
                                ' On Cancel this line is skipped, and the culture, Excel and the
                                ' form are left untouched.
                                If .ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
                                    ' The template is copied over the chosen path, replacing any
                                    ' existing file, and only the copy is opened and edited. If a
                                    ' later error occurs, the copy stays at that path with the
                                    ' template's contents.
                                    File.Copy(tFile, sf.FileName, True)

                                    ' The previous culture is kept here so it can be put back
                                    ' after Excel has been released.
                                    Dim OldCultureInfo = Threading.Thread.CurrentThread.CurrentCulture
                                    ' From here on, number-to-text conversions use '.' as the
                                    ' decimal separator, so formula strings such as '0.2*3*0.4 =
                                    ' 0.24' come out the same whatever the user's regional
                                    ' settings are.
                                    Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                                    Dim oXL As Object
                                    ' A new Excel process is started through late-bound COM; Quit
                                    ' ends it after the cells have been written.
                                    oXL = CreateObject("Excel.Application")
                                    Dim oWb As Object
                                    ' The workbook opened is the fresh copy at the chosen path,
                                    ' never the template itself, and only its first worksheet is
                                    ' filled.
                                    oWb = oXL.Workbooks.Open(sf.FileName)
                                    Dim oSheet As Object
                                    oSheet = oWb.Worksheets(1)
                                    ''Them so moi
                                    If xX = 1 Then
                                        ' This single-section branch reads fields 3 and 4. With
                                        ' the record '2.5^1^3000^200^400' the values are D = 2.5,
                                        ' L = 3, b = 0.2 and h = 0.4.
                                        Dim b As Decimal = XtermArray(3) / 1000
                                        Dim h As Decimal = XtermArray(4) / 1000
                                        ' B6 holds the product as readable text ('0.2*3*0.4 =
                                        ' 0.24' in the example), and D5 holds the same rounded
                                        ' number as a value.
                                        Set_Range_Value(oSheet, "B", 6, b & "*" & L & "*" & h & " = " & Math.Round(b * L * h, 3))
                                        Set_Range_Value(oSheet, "D", 5, Math.Round(b * L * h, 3))

                                        ' For the example B9 reads '3*0.2 = 0.6'.
                                        Set_Range_Value(oSheet, "B", 9, L & "*" & b & " = " & Math.Round(L * b, 3))

                                        ' B11 holds twice the product of h and b, which is
                                        ' '2*0.4*0.2 = 0.16' in the example.
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*" & h & "*" & b & " = " & Math.Round(2 * h * b, 3))
                                        ' D7 adds the two results, each rounded to three places
                                        ' before the sum, so it matches the figures shown in B9
                                        ' and B11 (0.16 + 0.6 = 0.76 in the example).
                                        Set_Range_Value(oSheet, "D", 7, Math.Round(2 * h * b, 3) + Math.Round(L * b, 3))

                                        ' D is written back with rounding only: B13 as 'value =
                                        ' value' text and D12 as the number. Math.Round on a
                                        ' Decimal rounds halves to even, so 0.1245 gives 0.124.
                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        ' Rows 16 and 18 repeat the texts of rows 9 and 11, and
                                        ' D14 repeats the D7 sum. In every branch both blocks of
                                        ' the sheet therefore show the same figures.
                                        Set_Range_Value(oSheet, "B", 16, L & "*" & b & " = " & Math.Round(L * b, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*" & h & "*" & b & " = " & Math.Round(2 * h * b, 3))
                                        Set_Range_Value(oSheet, "D", 14, Math.Round(2 * h * b, 3) + Math.Round(L * b, 3))

                                    ElseIf xX = 2 Then
                                        ' Branch 2 adds one pair after b1 and h1. Each extra pair
                                        ' adds hn times bn to the product sum, while only its hn
                                        ' value joins b1 in the row 9 sum. The record
                                        ' '0^2^2000^300^500^100^200' gives L = 2, b1 = 0.3, h1 =
                                        ' 0.5, hn1 = 0.1 and bn1 = 0.2.
                                        Dim b1 As Decimal = XtermArray(3) / 1000
                                        Dim h1 As Decimal = XtermArray(4) / 1000
                                        Dim hn1 As Decimal = XtermArray(5) / 1000
                                        Dim bn1 As Decimal = XtermArray(6) / 1000
                                        ' For the example the product sum is 0.15 + 0.02 = 0.17,
                                        ' and multiplying by L gives 0.34.
                                        Set_Range_Value(oSheet, "B", 6, "(" & b1 & "*" & h1 & "+" & hn1 & "*" & bn1 & ")" & "*" & L & " = " & Math.Round((b1 * h1 + hn1 * bn1) * L, 3))

                                        ' D5 holds the same rounded total that ends the B6 text.
                                        Set_Range_Value(oSheet, "D", 5, Math.Round((b1 * h1 + hn1 * bn1) * L, 3))
                                        ' For the example this gives (0.3 + 0.1) * 2 = 0.8.
                                        Set_Range_Value(oSheet, "B", 9, "(" & b1 & "+" & hn1 & ")" & "*" & L & " = " & Math.Round((b1 + hn1) * L, 3))
                                        ' For the example this gives 2 * 0.17 = 0.34. The text
                                        ' lists h1 before b1, although the value computed is the
                                        ' same.
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & ")" & " = " & Math.Round(2 * (b1 * h1 + hn1 * bn1), 3))
                                        ' For the example D7 is 0.8 + 0.34 = 1.14.
                                        Set_Range_Value(oSheet, "D", 7, Math.Round((b1 + hn1) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1), 3))

                                        ' The D rows are written identically in every branch,
                                        ' independent of the pairs.
                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        ' Rows 16 and 18 use the same expressions as rows 9 and 11
                                        ' just above.
                                        Set_Range_Value(oSheet, "B", 16, "(" & b1 & "+" & hn1 & ")" & "*" & L & " = " & Math.Round((b1 + hn1) * L, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & ")" & " = " & Math.Round(2 * (b1 * h1 + hn1 * bn1), 3))
                                        Set_Range_Value(oSheet, "D", 14, Math.Round((b1 + hn1) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1), 3))


                                    ElseIf xX = 3 Then
                                        ' Each higher branch repeats branch 2 with one more (hn,
                                        ' bn) pair read from the next two indexes. Branch 3
                                        ' therefore needs nine fields, indexes 0 to 8.
                                        Dim b1 As Decimal = XtermArray(3) / 1000
                                        Dim h1 As Decimal = XtermArray(4) / 1000
                                        Dim hn1 As Decimal = XtermArray(5) / 1000
                                        Dim bn1 As Decimal = XtermArray(6) / 1000
                                        ' Indexes 7 and 8 supply the second extra pair.
                                        Dim hn2 As Decimal = XtermArray(7) / 1000
                                        Dim bn2 As Decimal = XtermArray(8) / 1000
                                        ' The product sum now has three terms, b1*h1 plus one
                                        ' product for each pair, and it is multiplied by L as
                                        ' before.
                                        Set_Range_Value(oSheet, "B", 6, "(" & b1 & "*" & h1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & ")" & "*" & L & " = " & Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2) * L, 3))
                                        Set_Range_Value(oSheet, "D", 5, Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2) * L, 3))
                                        Set_Range_Value(oSheet, "B", 9, "(" & b1 & "+" & hn1 & "+" & hn2 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2) * L, 3))
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2), 3))
                                        Set_Range_Value(oSheet, "D", 7, Math.Round((b1 + hn1 + hn2) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2), 3))

                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        Set_Range_Value(oSheet, "B", 16, "(" & b1 & "+" & hn1 & "+" & hn2 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2) * L, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2), 3))
                                        ' The two rounded terms are added in the opposite order to
                                        ' D7, which gives the same value.
                                        Set_Range_Value(oSheet, "D", 14, Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2), 3) + Math.Round((b1 + hn1 + hn2) * L, 3))

                                    ElseIf xX = 4 Then
                                        ' Branch 4 reads up to index 10, so its record needs at
                                        ' least 11 fields. A shorter record leaves the missing
                                        ' values at zero through Resume Next and sets Err, so the
                                        ' copy is closed unsaved. Fields beyond the last index
                                        ' read are ignored.
                                        Dim b1 As Decimal = XtermArray(3) / 1000
                                        Dim h1 As Decimal = XtermArray(4) / 1000
                                        Dim hn1 As Decimal = XtermArray(5) / 1000
                                        Dim bn1 As Decimal = XtermArray(6) / 1000
                                        Dim hn2 As Decimal = XtermArray(7) / 1000
                                        Dim bn2 As Decimal = XtermArray(8) / 1000
                                        ' Indexes 9 and 10 supply the third pair.
                                        Dim hn3 As Decimal = XtermArray(9) / 1000
                                        Dim bn3 As Decimal = XtermArray(10) / 1000
                                        Set_Range_Value(oSheet, "B", 6, "(" & b1 & "*" & h1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & ")" & "*" & L & " = " & Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3) * L, 3))
                                        Set_Range_Value(oSheet, "D", 5, Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3) * L, 3))
                                        Set_Range_Value(oSheet, "B", 9, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3) * L, 3))
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3), 3))
                                        Set_Range_Value(oSheet, "D", 7, Math.Round((b1 + hn1 + hn2 + hn3) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3), 3))

                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        Set_Range_Value(oSheet, "B", 16, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3) * L, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3), 3))
                                        Set_Range_Value(oSheet, "D", 14, Math.Round((b1 + hn1 + hn2 + hn3) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3), 3))

                                    ElseIf xX = 5 Then
                                        ' Branch 5 reads indexes 3 to 12, so its record needs 13
                                        ' fields.
                                        Dim b1 As Decimal = XtermArray(3) / 1000
                                        Dim h1 As Decimal = XtermArray(4) / 1000
                                        Dim hn1 As Decimal = XtermArray(5) / 1000
                                        Dim bn1 As Decimal = XtermArray(6) / 1000
                                        Dim hn2 As Decimal = XtermArray(7) / 1000
                                        Dim bn2 As Decimal = XtermArray(8) / 1000
                                        Dim hn3 As Decimal = XtermArray(9) / 1000
                                        Dim bn3 As Decimal = XtermArray(10) / 1000
                                        ' Indexes 11 and 12 supply the fourth pair.
                                        Dim hn4 As Decimal = XtermArray(11) / 1000
                                        Dim bn4 As Decimal = XtermArray(12) / 1000
                                        Set_Range_Value(oSheet, "B", 6, "(" & b1 & "*" & h1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & ")" & "*" & L & " = " & Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4) * L, 3))
                                        Set_Range_Value(oSheet, "D", 5, Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4) * L, 3))
                                        Set_Range_Value(oSheet, "B", 9, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4) * L, 3))
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4), 3))
                                        Set_Range_Value(oSheet, "D", 7, Math.Round((b1 + hn1 + hn2 + hn3 + hn4) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4), 3))

                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        Set_Range_Value(oSheet, "B", 16, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4) * L, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4), 3))
                                        Set_Range_Value(oSheet, "D", 14, Math.Round((b1 + hn1 + hn2 + hn3 + hn4) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4), 3))


                                    ElseIf xX = 6 Then
                                        ' Branch 6 reads indexes 3 to 14, so its record needs 15
                                        ' fields.
                                        Dim b1 As Decimal = XtermArray(3) / 1000
                                        Dim h1 As Decimal = XtermArray(4) / 1000
                                        Dim hn1 As Decimal = XtermArray(5) / 1000
                                        Dim bn1 As Decimal = XtermArray(6) / 1000
                                        Dim hn2 As Decimal = XtermArray(7) / 1000
                                        Dim bn2 As Decimal = XtermArray(8) / 1000
                                        Dim hn3 As Decimal = XtermArray(9) / 1000
                                        Dim bn3 As Decimal = XtermArray(10) / 1000
                                        Dim hn4 As Decimal = XtermArray(11) / 1000
                                        Dim bn4 As Decimal = XtermArray(12) / 1000
                                        ' Indexes 13 and 14 supply the fifth pair.
                                        Dim hn5 As Decimal = XtermArray(13) / 1000
                                        Dim bn5 As Decimal = XtermArray(14) / 1000
                                        Set_Range_Value(oSheet, "B", 6, "(" & b1 & "*" & h1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & ")" & "*" & L & " = " & Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5) * L, 3))
                                        Set_Range_Value(oSheet, "D", 5, Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5) * L, 3))
                                        Set_Range_Value(oSheet, "B", 9, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5) * L, 3))
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5), 3))
                                        Set_Range_Value(oSheet, "D", 7, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5), 3))

                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        Set_Range_Value(oSheet, "B", 16, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5) * L, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5), 3))
                                        Set_Range_Value(oSheet, "D", 14, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5), 3))


                                    ElseIf xX = 7 Then
                                        ' Branch 7 reads indexes 3 to 16, so its record needs 17
                                        ' fields.
                                        Dim b1 As Decimal = XtermArray(3) / 1000
                                        Dim h1 As Decimal = XtermArray(4) / 1000
                                        Dim hn1 As Decimal = XtermArray(5) / 1000
                                        Dim bn1 As Decimal = XtermArray(6) / 1000
                                        Dim hn2 As Decimal = XtermArray(7) / 1000
                                        Dim bn2 As Decimal = XtermArray(8) / 1000
                                        Dim hn3 As Decimal = XtermArray(9) / 1000
                                        Dim bn3 As Decimal = XtermArray(10) / 1000
                                        Dim hn4 As Decimal = XtermArray(11) / 1000
                                        Dim bn4 As Decimal = XtermArray(12) / 1000
                                        Dim hn5 As Decimal = XtermArray(13) / 1000
                                        Dim bn5 As Decimal = XtermArray(14) / 1000
                                        ' Indexes 15 and 16 supply the sixth pair.
                                        Dim hn6 As Decimal = XtermArray(15) / 1000
                                        Dim bn6 As Decimal = XtermArray(16) / 1000

                                        Set_Range_Value(oSheet, "B", 6, "(" & b1 & "*" & h1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & ")" & "*" & L & " = " & Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6) * L, 3))
                                        Set_Range_Value(oSheet, "D", 5, Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6) * L, 3))
                                        Set_Range_Value(oSheet, "B", 9, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & "+" & hn6 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6) * L, 3))
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6), 3))
                                        Set_Range_Value(oSheet, "D", 7, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6), 3))

                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        Set_Range_Value(oSheet, "B", 16, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & "+" & hn6 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6) * L, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6), 3))
                                        Set_Range_Value(oSheet, "D", 14, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6), 3))


                                    ElseIf xX = 8 Then
                                        ' Branch 8 reads indexes 3 to 18, so its record needs 19
                                        ' fields.
                                        Dim b1 As Decimal = XtermArray(3) / 1000
                                        Dim h1 As Decimal = XtermArray(4) / 1000
                                        Dim hn1 As Decimal = XtermArray(5) / 1000
                                        Dim bn1 As Decimal = XtermArray(6) / 1000
                                        Dim hn2 As Decimal = XtermArray(7) / 1000
                                        Dim bn2 As Decimal = XtermArray(8) / 1000
                                        Dim hn3 As Decimal = XtermArray(9) / 1000
                                        Dim bn3 As Decimal = XtermArray(10) / 1000
                                        Dim hn4 As Decimal = XtermArray(11) / 1000
                                        Dim bn4 As Decimal = XtermArray(12) / 1000
                                        Dim hn5 As Decimal = XtermArray(13) / 1000
                                        Dim bn5 As Decimal = XtermArray(14) / 1000
                                        Dim hn6 As Decimal = XtermArray(15) / 1000
                                        Dim bn6 As Decimal = XtermArray(16) / 1000
                                        ' Indexes 17 and 18 supply the seventh pair.
                                        Dim hn7 As Decimal = XtermArray(17) / 1000
                                        Dim bn7 As Decimal = XtermArray(18) / 1000

                                        Set_Range_Value(oSheet, "B", 6, "(" & b1 & "*" & h1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & "+" & hn7 & "*" & bn7 & ")" & "*" & L & " = " & Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7) * L, 3))
                                        Set_Range_Value(oSheet, "D", 5, Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7) * L, 3))
                                        Set_Range_Value(oSheet, "B", 9, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & "+" & hn6 & "+" & hn7 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7) * L, 3))
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & "+" & hn7 & "*" & bn7 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7), 3))
                                        Set_Range_Value(oSheet, "D", 7, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7), 3))

                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        Set_Range_Value(oSheet, "B", 16, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & "+" & hn6 & "+" & hn7 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7) * L, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & "+" & hn7 & "*" & bn7 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7), 3))
                                        Set_Range_Value(oSheet, "D", 14, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7), 3))

                                    ElseIf xX = 9 Then
                                        ' Branch 9 reads indexes 3 to 20, so its record needs 21
                                        ' fields.
                                        Dim b1 As Decimal = XtermArray(3) / 1000
                                        Dim h1 As Decimal = XtermArray(4) / 1000
                                        Dim hn1 As Decimal = XtermArray(5) / 1000
                                        Dim bn1 As Decimal = XtermArray(6) / 1000
                                        Dim hn2 As Decimal = XtermArray(7) / 1000
                                        Dim bn2 As Decimal = XtermArray(8) / 1000
                                        Dim hn3 As Decimal = XtermArray(9) / 1000
                                        Dim bn3 As Decimal = XtermArray(10) / 1000
                                        Dim hn4 As Decimal = XtermArray(11) / 1000
                                        Dim bn4 As Decimal = XtermArray(12) / 1000
                                        Dim hn5 As Decimal = XtermArray(13) / 1000
                                        Dim bn5 As Decimal = XtermArray(14) / 1000
                                        Dim hn6 As Decimal = XtermArray(15) / 1000
                                        Dim bn6 As Decimal = XtermArray(16) / 1000
                                        Dim hn7 As Decimal = XtermArray(17) / 1000
                                        Dim bn7 As Decimal = XtermArray(18) / 1000
                                        ' Indexes 19 and 20 supply the eighth pair.
                                        Dim hn8 As Decimal = XtermArray(19) / 1000
                                        Dim bn8 As Decimal = XtermArray(20) / 1000


                                        Set_Range_Value(oSheet, "B", 6, "(" & b1 & "*" & h1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & "+" & hn7 & "*" & bn7 & "+" & hn8 & "*" & bn8 & ")" & "*" & L & " = " & Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8) * L, 3))
                                        Set_Range_Value(oSheet, "D", 5, Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8) * L, 3))
                                        Set_Range_Value(oSheet, "B", 9, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & "+" & hn6 & "+" & hn7 & "+" & hn8 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7 + hn8) * L, 3))
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & "+" & hn7 & "*" & bn7 & "+" & hn8 & "*" & bn8 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8), 3))
                                        Set_Range_Value(oSheet, "D", 7, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7 + hn8) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8), 3))

                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        Set_Range_Value(oSheet, "B", 16, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & "+" & hn6 & "+" & hn7 & "+" & hn8 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7 + hn8) * L, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & "+" & hn7 & "*" & bn7 & "+" & hn8 & "*" & bn8 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8), 3))
                                        Set_Range_Value(oSheet, "D", 14, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7 + hn8) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8), 3))

                                    ElseIf xX = 10 Then
                                        ' Branch 10 is the largest and reads indexes 3 to 22, so
                                        ' its record needs 23 fields.
                                        Dim b1 As Decimal = XtermArray(3) / 1000
                                        Dim h1 As Decimal = XtermArray(4) / 1000
                                        Dim hn1 As Decimal = XtermArray(5) / 1000
                                        Dim bn1 As Decimal = XtermArray(6) / 1000
                                        Dim hn2 As Decimal = XtermArray(7) / 1000
                                        Dim bn2 As Decimal = XtermArray(8) / 1000
                                        Dim hn3 As Decimal = XtermArray(9) / 1000
                                        Dim bn3 As Decimal = XtermArray(10) / 1000
                                        Dim hn4 As Decimal = XtermArray(11) / 1000
                                        Dim bn4 As Decimal = XtermArray(12) / 1000
                                        Dim hn5 As Decimal = XtermArray(13) / 1000
                                        Dim bn5 As Decimal = XtermArray(14) / 1000
                                        Dim hn6 As Decimal = XtermArray(15) / 1000
                                        Dim bn6 As Decimal = XtermArray(16) / 1000
                                        Dim hn7 As Decimal = XtermArray(17) / 1000
                                        Dim bn7 As Decimal = XtermArray(18) / 1000
                                        Dim hn8 As Decimal = XtermArray(19) / 1000
                                        Dim bn8 As Decimal = XtermArray(20) / 1000
                                        ' Indexes 21 and 22 supply the ninth pair.
                                        Dim hn9 As Decimal = XtermArray(21) / 1000
                                        Dim bn9 As Decimal = XtermArray(22) / 1000


                                        ' An xX outside the whole numbers 1 to 10, such as 0, 11
                                        ' or 1.5, matches no branch and writes no cells. If no
                                        ' error was raised, the untouched template copy is then
                                        ' saved as it is.
                                        Set_Range_Value(oSheet, "B", 6, "(" & b1 & "*" & h1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & "+" & hn7 & "*" & bn7 & "+" & hn8 & "*" & bn8 & "+" & hn9 & "*" & bn9 & ")" & "*" & L & " = " & Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8 + hn9 * bn9) * L, 3))
                                        Set_Range_Value(oSheet, "D", 5, Math.Round((b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8 + hn9 * bn9) * L, 3))
                                        Set_Range_Value(oSheet, "B", 9, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & "+" & hn6 & "+" & hn7 & "+" & hn8 & "+" & hn9 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7 + hn8 + hn9) * L, 3))
                                        Set_Range_Value(oSheet, "B", 11, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & "+" & hn7 & "*" & bn7 & "+" & hn8 & "*" & bn8 & "+" & hn9 & "*" & bn9 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8 + hn9 * bn9), 3))
                                        Set_Range_Value(oSheet, "D", 7, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7 + hn8 + hn9) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8 + hn9 * bn9), 3))

                                        ' As in every branch, D goes into B13 as text and into D12
                                        ' as a number.
                                        Set_Range_Value(oSheet, "B", 13, Math.Round(D, 3) & " = " & Math.Round(D, 3))
                                        Set_Range_Value(oSheet, "D", 12, Math.Round(D, 3))

                                        Set_Range_Value(oSheet, "B", 16, "(" & b1 & "+" & hn1 & "+" & hn2 & "+" & hn3 & "+" & hn4 & "+" & hn5 & "+" & hn6 & "+" & hn7 & "+" & hn8 & "+" & hn9 & ")" & "*" & L & " = " & Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7 + hn8 + hn9) * L, 3))
                                        Set_Range_Value(oSheet, "B", 18, 2 & "*(" & h1 & "*" & b1 & "+" & hn1 & "*" & bn1 & "+" & hn2 & "*" & bn2 & "+" & hn3 & "*" & bn3 & "+" & hn4 & "*" & bn4 & "+" & hn5 & "*" & bn5 & "+" & hn6 & "*" & bn6 & "+" & hn7 & "*" & bn7 & "+" & hn8 & "*" & bn8 & "+" & hn9 & "*" & bn9 & ") = " & Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8 + hn9 * bn9), 3))
                                        ' D14 equals D7 here as well.
                                        Set_Range_Value(oSheet, "D", 14, Math.Round((b1 + hn1 + hn2 + hn3 + hn4 + hn5 + hn6 + hn7 + hn8 + hn9) * L, 3) + Math.Round(2 * (b1 * h1 + hn1 * bn1 + hn2 * bn2 + hn3 * bn3 + hn4 * bn4 + hn5 * bn5 + hn6 * bn6 + hn7 * bn7 + hn8 * bn8 + hn9 * bn9), 3))

                                    End If
                                    ' When no error was raised, the workbook is saved before it
                                    ' is closed so the filled cells persist in the chosen file.
                                    ' Quit then ends the instance started above.
                                    If Err.Number = 0 Then
                                        oWb.Save()
                                        oWb.Close()
                                    Else
                                        ' An error anywhere after this line's Err.Clear, including
                                        ' a failed conversion or a COM call, shows its message and
                                        ' closes the copy without saving, so the chosen file keeps
                                        ' the template's contents.
                                        MsgBox(Err.Description)
                                        oWb.Close(False)
                                    End If
                                    ' Quit runs on both the save path and the error path, so the
                                    ' Excel process started above is ended either way.
                                    oXL.Quit()
                                    ' Each COM wrapper is released explicitly after Quit, from the
                                    ' worksheet outward to the application, rather than waiting
                                    ' for garbage collection to finalize the wrappers.
                                    Marshal.ReleaseComObject(oSheet)
                                    Marshal.ReleaseComObject(oWb)
                                    Marshal.ReleaseComObject(oXL)

                                    ' The culture is restored only on the accepted path, the same
                                    ' path on which it was changed.
                                    Threading.Thread.CurrentThread.CurrentCulture = OldCultureInfo
                                    ' The form is closed once a workbook has been handled, whether
                                    ' it was saved or discarded.
                                    Me.Close()
                                End If
                            End With
                        End If
                    End If
                Next
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Holds the size of whichever picture the pointer last entered. One field serves all four
    ''' pictures, so it depends on each MouseLeave following the MouseEnter of the same picture.
    ''' </summary>
    Dim initialSize As Size
    ''' <summary>
    ''' Passes link_WB to Process.Start, which opens it through the shell; the other three click
    ''' handlers do the same with their own link values.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        Process.Start(link_WB)
    End Sub
    ''' <summary>
    ''' This handler uses the same launch path as the first picture, but with link_FB.
    ''' </summary>
    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    ''' <summary>
    ''' This handler uses the same launch path, with link_ZL.
    ''' </summary>
    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    ''' <summary>
    ''' This handler uses the same launch path, with link_YTB.
    ''' </summary>
    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub

    ''' <summary>
    ''' The current size is stored before growing, so MouseLeave can restore the exact original
    ''' rather than shrinking by a percentage, which would not undo the growth exactly.
    ''' </summary>
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Each side grows by 10 percent, and CInt rounds halves to even. A 45 x 45 picture becomes
        ' 49 x 49, because 4.5 rounds to 4, while a 40 x 40 picture becomes 44 x 44.
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub

    ''' <summary>
    ''' Restores the size recorded by the matching MouseEnter.
    ''' </summary>
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub

    ''' <summary>
    ''' This uses the same grow step as the first picture and also overwrites the shared
    ''' initialSize.
    ''' </summary>
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1))
    End Sub

    ''' <summary>
    ''' Puts back the size stored when the pointer entered this picture.
    ''' </summary>
    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    ''' <summary>
    ''' This uses the same 10 percent grow step, again recording the prior size in the shared field
    ''' first.
    ''' </summary>
    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1))
    End Sub

    ''' <summary>
    ''' Restores the size that the YouTube picture's MouseEnter stored.
    ''' </summary>
    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub
    ''' <summary>
    ''' This uses the same grow step, and the stored size is overwritten before the picture is
    ''' enlarged.
    ''' </summary>
    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1))
    End Sub

    ''' <summary>
    ''' Restores the size stored on entry, completing the hover pair for this picture.
    ''' </summary>
    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub
End Class

' Builds a one-column quantity table for a column element from extended data stored on a line the
' user picks in the active AutoCAD drawing. Create_Data_COT prompts for a selection, opens a read
' transaction and scans the picked objects for the first Line entity that carries extended data
' under the application name held in molDraw.XData_COT. That data is a caret-separated string: its
' first field fills the reinforcement row, its second gives a segment count, and the later fields
' come in triples. From the triples the method writes formula strings for concrete volume and
' formwork area. The finished DataTable goes back to the caller, and Nothing comes back on cancel,
' an empty selection, no qualifying line, or a failing step.
Imports Autodesk.AutoCAD.Geometry
Imports System.Data.OleDb
Imports Microsoft.CSharp
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Returns a table built from only the first selected Line that has the extended data, because
    ''' the Return sits inside the loop and no later object is examined. It needs an active
    ''' document, since both the editor and the database come from
    ''' DocumentManager.MdiActiveDocument.
    ''' </summary>
    Private Function Create_Data_COT(ByVal originData As String) As DataTable
        ' ket_qua stays Nothing until a table is built, so each early Return before that point
        ' hands Nothing to the caller.
        Dim ket_qua As DataTable
        ' kq1 and kq2 hold the rounded formwork and concrete totals as numbers, alongside their
        ' text forms Bt1 and Bt2.
        Dim kq1 As Decimal
        Dim kq2 As Decimal
        ' Bt1 and Bt2 start empty. When the segment count matches none of the branches 1 to 10
        ' they stay empty, so the concrete and formwork rows of the table come out as blank
        ' strings.
        Dim Bt1 As String = ""
        Dim Bt2 As String = ""

        ' Bt4 and kq4 take the first XData field rounded to three places, whatever the segment
        ' count is.
        Dim kq4 As Decimal
        Dim Bt4 As String = ""


        ' A failing statement jumps to Loi_Du_Lieu below. A missing or non-numeric field
        ' therefore stops the method with a message and returns Nothing instead of writing
        ' zeros into the formula text.
        On Error GoTo Loi_Du_Lieu
        ' When no drawing is open, acDoc is Nothing, reading its Editor fails, and control goes to
        ' the error handler.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim objEd As Editor = acDoc.Editor


        '--- Hỏi người dùng chọn đối tượng
        Dim psr As PromptSelectionResult = objEd.GetSelection()
        ' Only Cancel gets an explicit early exit here; an OK status goes on to the selection set
        ' below.
        If psr.Status = PromptStatus.OK Then
        ElseIf psr.Status = PromptStatus.Cancel Then
            ' ket_qua is still Nothing at this point, so a cancelled prompt returns Nothing
            ' without any message box.
            Return ket_qua
        End If

        Dim acSSet As SelectionSet = psr.Value

        ' An empty selection also returns Nothing, before any transaction is opened.
        If acSSet.Count = 0 Then
            Return ket_qua
        End If

        ' Reads the database of the same active document that supplied the editor.
        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database

        ' The transaction is only read from and never committed. Leaving the Using block,
        ' including through the Return inside it, disposes the transaction.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Objects are visited in selection-set order, and that order decides which line is
            ' reported when several lines carry the data.
            For Each acSSObj As SelectedObject In acSSet

                ' Every selected id is opened for read before its type is tested.
                Dim ent As Entity = acTrans.GetObject(acSSObj.ObjectId, OpenMode.ForRead)
                ' Compares the runtime type name exactly, so only plain Line entities pass.
                ' Polylines, arcs and other entity types are skipped without a message.
                If ent.GetType().Name = "Line" Then
                    Dim lin As Line = ent
                    ' Reads the same entity again by its id; only its XData is used from here on.
                    Dim dbObj As DBObject = acTrans.GetObject(lin.ObjectId, OpenMode.ForRead)
                    ' Asks only for XData registered under molDraw.XData_COT. A line without that
                    ' application's data yields Nothing and is passed over, and the loop moves on
                    ' to the next selected object.
                    Dim resbuf As ResultBuffer = dbObj.GetXDataForApplication(molDraw.XData_COT)
                    If Not resbuf Is Nothing Then
                        Dim data As String = ""
                        ' Each ASCII-string item overwrites data, so when the XData holds several
                        ' strings only the last one is parsed. If it holds none, data stays empty
                        ' and the conversion of field 0 fails into the error handler.
                        For Each value As TypedValue In resbuf
                            If value.TypeCode = DxfCode.ExtendedDataAsciiString Then
                                data = value.Value
                            End If
                        Next
                        ' Fields are split on the caret. Index 0 is the number shown in the
                        ' reinforcement row and index 1 is the segment count n. Segment k, counted
                        ' from 1, sits at indices 3k-1, 3k and 3k+1 as one length followed by two
                        ' sizes. For example, "12.5^1^3000^400^300" gives b = 12.5, n = 1, l1 =
                        ' 3000, kc1 = 400 and kc2 = 300 before scaling.
                        Dim arr_data() As String = data.Split("^")
                        ' CDbl parses with the current culture. The decimal separator in the
                        ' stored text must match the machine's regional setting, or the value may
                        ' be misread or rejected into the handler.
                        Dim b As Decimal = CDbl(arr_data(0))
                        ' num is compared below with the whole numbers 1 to 10. Any other value,
                        ' including a fraction such as 1.5, selects no branch.
                        Dim num As Decimal = CDbl(arr_data(1))
                        Dim kq As String = ""
                        kq = "CỘT C "
                        ' The reinforcement row shows b rounded to three decimals on both sides of
                        ' the equals sign, so 12.5 gives "12.5 = 12.5". Nothing in it is derived
                        ' from the segment data.
                        Bt4 = Math.Round(b, 3) & " = " & Math.Round(b, 3)
                        kq4 = Math.Round(b, 3)
                        ' Branch n reads n triples, so the string needs at least 3n+2 fields. Two
                        ' segments, for example, need fields 0 to 7, and one segment needs fields
                        ' 0 to 4.
                        If num = 1 Then
                            ' Dividing by 1000 scales each stored value, so 3000 becomes 3 and 400
                            ' becomes 0.4. The string is converted to Double for the division and
                            ' the result is stored as Decimal.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            ' The concrete text is length times size times size, followed by its
                            ' value: 3*0.4*0.3 = 0.36 for the example. Math.Round on Decimal
                            ' rounds a midpoint to the even neighbour, so a product of exactly
                            ' 0.0125 shows as 0.012.
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & " = " & Math.Round(l1 * kc1 * kc2, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2, 3)
                            ' The formwork text is twice the length times the sum of the two
                            ' sizes, which is the perimeter of an a-by-b rectangle times the
                            ' length: 2*3*(0.4+0.3) = 4.2 for the example. The numbers are
                            ' concatenated using the current culture's number formatting.
                            Bt1 = 2 & "*" & l1 & "*(" & kc1 & "+" & kc2 & ")" & " = " & Math.Round(2 * l1 * (kc1 + kc2), 3)
                            kq1 = Math.Round((2 * l1 * (kc1 + kc2)), 3)

                        ElseIf num = 2 Then
                            ' With two segments both products are summed. For l1 = 3 with sizes
                            ' 0.4 and 0.3, and l2 = 2 with sizes 0.3 and 0.3, the concrete total
                            ' is 0.36 + 0.18 = 0.54.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            Dim l2 As Decimal = arr_data(5) / 1000
                            Dim kc3 As Decimal = arr_data(6) / 1000
                            Dim kc4 As Decimal = arr_data(7) / 1000
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & "+" & l2 & "*" & kc3 & "*" & kc4 & " = " & Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4, 3)
                            ' For several segments the factor 2 stays outside the bracket. For the
                            ' same two segments this gives 2*(3*(0.4+0.3)+2*(0.3+0.3)) =
                            ' 2*(2.1+1.2) = 6.6.
                            Bt1 = 2 & "*(" & l1 & "*(" & kc1 & "+" & kc2 & ")" & "+" & l2 & "*(" & kc3 & "+" & kc4 & "))" & " = " & Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4)), 3)
                            kq1 = Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4)), 3)

                        ElseIf num = 3 Then
                            ' From three segments on, each branch repeats the same pattern with
                            ' one more triple. Here l3 and its two sizes come from indices 8 to
                            ' 10.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            Dim l2 As Decimal = arr_data(5) / 1000
                            Dim kc3 As Decimal = arr_data(6) / 1000
                            Dim kc4 As Decimal = arr_data(7) / 1000
                            Dim l3 As Decimal = arr_data(8) / 1000
                            Dim kc5 As Decimal = arr_data(9) / 1000
                            Dim kc6 As Decimal = arr_data(10) / 1000
                            ' Each added segment appends "+l*a*b" to the concrete text and adds
                            ' its product to the total. Only the final sum is rounded, not each
                            ' term.
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & "+" & l2 & "*" & kc3 & "*" & kc4 & "+" & l3 & "*" & kc5 & "*" & kc6 & " = " & Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6, 3)
                            Bt1 = 2 & "*(" & l1 & "*(" & kc1 & "+" & kc2 & ")" & "+" & l2 & "*(" & kc3 & "+" & kc4 & ")" & "+" & l3 & "*(" & kc5 & "+" & kc6 & "))" & " = " & Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6)), 3)
                            kq1 = Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6)), 3)

                            MsgBox(l1 & "^" & l2 & "^" & l3)


                        ElseIf num = 4 Then
                            ' Four segments read indices 2 to 13, so the string needs at least 14
                            ' fields.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            Dim l2 As Decimal = arr_data(5) / 1000
                            Dim kc3 As Decimal = arr_data(6) / 1000
                            Dim kc4 As Decimal = arr_data(7) / 1000
                            Dim l3 As Decimal = arr_data(8) / 1000
                            Dim kc5 As Decimal = arr_data(9) / 1000
                            Dim kc6 As Decimal = arr_data(10) / 1000
                            Dim l4 As Decimal = arr_data(11) / 1000
                            Dim kc7 As Decimal = arr_data(12) / 1000
                            Dim kc8 As Decimal = arr_data(13) / 1000
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & "+" & l2 & "*" & kc3 & "*" & kc4 & "+" & l3 & "*" & kc5 & "*" & kc6 & "+" & l4 & "*" & kc7 & "*" & kc8 & " = " & Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8, 3)
                            Bt1 = 2 & "*(" & l1 & "*(" & kc1 & "+" & kc2 & ")" & "+" & l2 & "*(" & kc3 & "+" & kc4 & ")" & "+" & l3 & "*(" & kc5 & "+" & kc6 & ")" & "+" & l4 & "*(" & kc7 & "+" & kc8 & "))" & " = " & Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8)), 3)
                            kq1 = Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8)), 3)
                        ElseIf num = 5 Then
                            ' Five segments read indices 2 to 16, so the string needs at least 17
                            ' fields.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            Dim l2 As Decimal = arr_data(5) / 1000
                            Dim kc3 As Decimal = arr_data(6) / 1000
                            Dim kc4 As Decimal = arr_data(7) / 1000
                            Dim l3 As Decimal = arr_data(8) / 1000
                            Dim kc5 As Decimal = arr_data(9) / 1000
                            Dim kc6 As Decimal = arr_data(10) / 1000
                            Dim l4 As Decimal = arr_data(11) / 1000
                            Dim kc7 As Decimal = arr_data(12) / 1000
                            Dim kc8 As Decimal = arr_data(13) / 1000
                            Dim l5 As Decimal = arr_data(14) / 1000
                            Dim kc9 As Decimal = arr_data(15) / 1000
                            Dim kc10 As Decimal = arr_data(16) / 1000
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & "+" & l2 & "*" & kc3 & "*" & kc4 & "+" & l3 & "*" & kc5 & "*" & kc6 & "+" & l4 & "*" & kc7 & "*" & kc8 & "+" & l5 & "*" & kc9 & "*" & kc10 & " = " & Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10, 3)
                            Bt1 = 2 & "*(" & l1 & "*(" & kc1 & "+" & kc2 & ")" & "+" & l2 & "*(" & kc3 & "+" & kc4 & ")" & "+" & l3 & "*(" & kc5 & "+" & kc6 & ")" & "+" & l4 & "*(" & kc7 & "+" & kc8 & ")" & "+" & l5 & "*(" & kc9 & "+" & kc10 & "))" & " = " & Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10)), 3)
                            kq1 = Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10)), 3)

                        ElseIf num = 6 Then
                            ' Six segments read indices 2 to 19, so the string needs at least 20
                            ' fields.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            Dim l2 As Decimal = arr_data(5) / 1000
                            Dim kc3 As Decimal = arr_data(6) / 1000
                            Dim kc4 As Decimal = arr_data(7) / 1000
                            Dim l3 As Decimal = arr_data(8) / 1000
                            Dim kc5 As Decimal = arr_data(9) / 1000
                            Dim kc6 As Decimal = arr_data(10) / 1000
                            Dim l4 As Decimal = arr_data(11) / 1000
                            Dim kc7 As Decimal = arr_data(12) / 1000
                            Dim kc8 As Decimal = arr_data(13) / 1000
                            Dim l5 As Decimal = arr_data(14) / 1000
                            Dim kc9 As Decimal = arr_data(15) / 1000
                            Dim kc10 As Decimal = arr_data(16) / 1000
                            Dim l6 As Decimal = arr_data(17) / 1000
                            Dim kc11 As Decimal = arr_data(18) / 1000
                            Dim kc12 As Decimal = arr_data(19) / 1000
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & "+" & l2 & "*" & kc3 & "*" & kc4 & "+" & l3 & "*" & kc5 & "*" & kc6 & "+" & l4 & "*" & kc7 & "*" & kc8 & "+" & l5 & "*" & kc9 & "*" & kc10 & "+" & l6 & "*" & kc11 & "*" & kc12 & " = " & Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12, 3)
                            Bt1 = 2 & "*(" & l1 & "*(" & kc1 & "+" & kc2 & ")" & "+" & l2 & "*(" & kc3 & "+" & kc4 & ")" & "+" & l3 & "*(" & kc5 & "+" & kc6 & ")" & "+" & l4 & "*(" & kc7 & "+" & kc8 & ")" & "+" & l5 & "*(" & kc9 & "+" & kc10 & ")" & "+" & l6 & "*(" & kc11 & "+" & kc12 & "))" & " = " & Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12)), 3)
                            kq1 = Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12)), 3)

                        ElseIf num = 7 Then
                            ' Seven segments read indices 2 to 22, so the string needs at least 23
                            ' fields.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            Dim l2 As Decimal = arr_data(5) / 1000
                            Dim kc3 As Decimal = arr_data(6) / 1000
                            Dim kc4 As Decimal = arr_data(7) / 1000
                            Dim l3 As Decimal = arr_data(8) / 1000
                            Dim kc5 As Decimal = arr_data(9) / 1000
                            Dim kc6 As Decimal = arr_data(10) / 1000
                            Dim l4 As Decimal = arr_data(11) / 1000
                            Dim kc7 As Decimal = arr_data(12) / 1000
                            Dim kc8 As Decimal = arr_data(13) / 1000
                            Dim l5 As Decimal = arr_data(14) / 1000
                            Dim kc9 As Decimal = arr_data(15) / 1000
                            Dim kc10 As Decimal = arr_data(16) / 1000
                            Dim l6 As Decimal = arr_data(17) / 1000
                            Dim kc11 As Decimal = arr_data(18) / 1000
                            Dim kc12 As Decimal = arr_data(19) / 1000
                            Dim l7 As Decimal = arr_data(20) / 1000
                            Dim kc13 As Decimal = arr_data(21) / 1000
                            Dim kc14 As Decimal = arr_data(22) / 1000
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & "+" & l2 & "*" & kc3 & "*" & kc4 & "+" & l3 & "*" & kc5 & "*" & kc6 & "+" & l4 & "*" & kc7 & "*" & kc8 & "+" & l5 & "*" & kc9 & "*" & kc10 & "+" & l6 & "*" & kc11 & "*" & kc12 & "+" & l7 & "*" & kc13 & "*" & kc14 & " = " & Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12 + l7 * kc13 * kc14, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12 + l7 * kc13 * kc14, 3)
                            Bt1 = 2 & "*(" & l1 & "*(" & kc1 & "+" & kc2 & ")" & "+" & l2 & "*(" & kc3 & "+" & kc4 & ")" & "+" & l3 & "*(" & kc5 & "+" & kc6 & ")" & "+" & l4 & "*(" & kc7 & "+" & kc8 & ")" & "+" & l5 & "*(" & kc9 & "+" & kc10 & ")" & "+" & l6 & "*(" & kc11 & "+" & kc12 & ")" & "+" & l7 & "*(" & kc13 & "+" & kc14 & "))" & " = " & Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12) + l7 * (kc13 + kc14)), 3)
                            kq1 = Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12) + l7 * (kc13 + kc14)), 3)

                        ElseIf num = 8 Then
                            ' Eight segments read indices 2 to 25, so the string needs at least 26
                            ' fields.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            Dim l2 As Decimal = arr_data(5) / 1000
                            Dim kc3 As Decimal = arr_data(6) / 1000
                            Dim kc4 As Decimal = arr_data(7) / 1000
                            Dim l3 As Decimal = arr_data(8) / 1000
                            Dim kc5 As Decimal = arr_data(9) / 1000
                            Dim kc6 As Decimal = arr_data(10) / 1000
                            Dim l4 As Decimal = arr_data(11) / 1000
                            Dim kc7 As Decimal = arr_data(12) / 1000
                            Dim kc8 As Decimal = arr_data(13) / 1000
                            Dim l5 As Decimal = arr_data(14) / 1000
                            Dim kc9 As Decimal = arr_data(15) / 1000
                            Dim kc10 As Decimal = arr_data(16) / 1000
                            Dim l6 As Decimal = arr_data(17) / 1000
                            Dim kc11 As Decimal = arr_data(18) / 1000
                            Dim kc12 As Decimal = arr_data(19) / 1000
                            Dim l7 As Decimal = arr_data(20) / 1000
                            Dim kc13 As Decimal = arr_data(21) / 1000
                            Dim kc14 As Decimal = arr_data(22) / 1000
                            Dim l8 As Decimal = arr_data(23) / 1000
                            Dim kc15 As Decimal = arr_data(24) / 1000
                            Dim kc16 As Decimal = arr_data(25) / 1000
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & "+" & l2 & "*" & kc3 & "*" & kc4 & "+" & l3 & "*" & kc5 & "*" & kc6 & "+" & l4 & "*" & kc7 & "*" & kc8 & "+" & l5 & "*" & kc9 & "*" & kc10 & "+" & l6 & "*" & kc11 & "*" & kc12 & "+" & l7 & "*" & kc13 & "*" & kc14 & "+" & l8 & "*" & kc15 & "*" & kc16 & " = " & Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12 + l7 * kc13 * kc14 + l8 * kc15 * kc16, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12 + l7 * kc13 * kc14 + l8 * kc15 * kc16, 3)
                            Bt1 = 2 & "*(" & l1 & "*(" & kc1 & "+" & kc2 & ")" & "+" & l2 & "*(" & kc3 & "+" & kc4 & ")" & "+" & l3 & "*(" & kc5 & "+" & kc6 & ")" & "+" & l4 & "*(" & kc7 & "+" & kc8 & ")" & "+" & l5 & "*(" & kc9 & "+" & kc10 & ")" & "+" & l6 & "*(" & kc11 & "+" & kc12 & ")" & "+" & l7 & "*(" & kc13 & "+" & kc14 & ")" & "+" & l8 & "*(" & kc15 & "+" & kc16 & "))" & " = " & Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12) + l7 * (kc13 + kc14) + l8 * (kc15 + kc16)), 3)
                            kq1 = Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12) + l7 * (kc13 + kc14) + l8 * (kc15 + kc16)), 3)
                        ElseIf num = 9 Then
                            ' Nine segments read indices 2 to 28, so the string needs at least 29
                            ' fields.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            Dim l2 As Decimal = arr_data(5) / 1000
                            Dim kc3 As Decimal = arr_data(6) / 1000
                            Dim kc4 As Decimal = arr_data(7) / 1000
                            Dim l3 As Decimal = arr_data(8) / 1000
                            Dim kc5 As Decimal = arr_data(9) / 1000
                            Dim kc6 As Decimal = arr_data(10) / 1000
                            Dim l4 As Decimal = arr_data(11) / 1000
                            Dim kc7 As Decimal = arr_data(12) / 1000
                            Dim kc8 As Decimal = arr_data(13) / 1000
                            Dim l5 As Decimal = arr_data(14) / 1000
                            Dim kc9 As Decimal = arr_data(15) / 1000
                            Dim kc10 As Decimal = arr_data(16) / 1000
                            Dim l6 As Decimal = arr_data(17) / 1000
                            Dim kc11 As Decimal = arr_data(18) / 1000
                            Dim kc12 As Decimal = arr_data(19) / 1000
                            Dim l7 As Decimal = arr_data(20) / 1000
                            Dim kc13 As Decimal = arr_data(21) / 1000
                            Dim kc14 As Decimal = arr_data(22) / 1000
                            Dim l8 As Decimal = arr_data(23) / 1000
                            Dim kc15 As Decimal = arr_data(24) / 1000
                            Dim kc16 As Decimal = arr_data(25) / 1000
                            Dim l9 As Decimal = arr_data(26) / 1000
                            Dim kc17 As Decimal = arr_data(27) / 1000
                            Dim kc18 As Decimal = arr_data(28) / 1000
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & "+" & l2 & "*" & kc3 & "*" & kc4 & "+" & l3 & "*" & kc5 & "*" & kc6 & "+" & l4 & "*" & kc7 & "*" & kc8 & "+" & l5 & "*" & kc9 & "*" & kc10 & "+" & l6 & "*" & kc11 & "*" & kc12 & "+" & l7 & "*" & kc13 & "*" & kc14 & "+" & l8 & "*" & kc15 & "*" & kc16 & "+" & l9 & "*" & kc17 & "*" & kc18 & " = " & Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12 + l7 * kc13 * kc14 + l8 * kc15 * kc16 + l9 * kc17 * kc18, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12 + l7 * kc13 * kc14 + l8 * kc15 * kc16 + l9 * kc17 * kc18, 3)
                            Bt1 = 2 & "*(" & l1 & "*(" & kc1 & "+" & kc2 & ")" & "+" & l2 & "*(" & kc3 & "+" & kc4 & ")" & "+" & l3 & "*(" & kc5 & "+" & kc6 & ")" & "+" & l4 & "*(" & kc7 & "+" & kc8 & ")" & "+" & l5 & "*(" & kc9 & "+" & kc10 & ")" & "+" & l6 & "*(" & kc11 & "+" & kc12 & ")" & "+" & l7 & "*(" & kc13 & "+" & kc14 & ")" & "+" & l8 & "*(" & kc15 & "+" & kc16 & ")" & "+" & l9 & "*(" & kc17 & "+" & kc18 & "))" & " = " & Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12) + l7 * (kc13 + kc14) + l8 * (kc15 + kc16) + l9 * (kc17 + kc18)), 3)
                            kq1 = Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12) + l7 * (kc13 + kc14) + l8 * (kc15 + kc16) + l9 * (kc17 + kc18)), 3)
                        ElseIf num = 10 Then
                            ' Ten segments read indices 2 to 31 and is the largest count handled.
                            ' A count above ten selects no branch and leaves the concrete and
                            ' formwork rows blank.
                            Dim l1 As Decimal = arr_data(2) / 1000
                            Dim kc1 As Decimal = arr_data(3) / 1000
                            Dim kc2 As Decimal = arr_data(4) / 1000
                            Dim l2 As Decimal = arr_data(5) / 1000
                            Dim kc3 As Decimal = arr_data(6) / 1000
                            Dim kc4 As Decimal = arr_data(7) / 1000
                            Dim l3 As Decimal = arr_data(8) / 1000
                            Dim kc5 As Decimal = arr_data(9) / 1000
                            Dim kc6 As Decimal = arr_data(10) / 1000
                            Dim l4 As Decimal = arr_data(11) / 1000
                            Dim kc7 As Decimal = arr_data(12) / 1000
                            Dim kc8 As Decimal = arr_data(13) / 1000
                            Dim l5 As Decimal = arr_data(14) / 1000
                            Dim kc9 As Decimal = arr_data(15) / 1000
                            Dim kc10 As Decimal = arr_data(16) / 1000
                            Dim l6 As Decimal = arr_data(17) / 1000
                            Dim kc11 As Decimal = arr_data(18) / 1000
                            Dim kc12 As Decimal = arr_data(19) / 1000
                            Dim l7 As Decimal = arr_data(20) / 1000
                            Dim kc13 As Decimal = arr_data(21) / 1000
                            Dim kc14 As Decimal = arr_data(22) / 1000
                            Dim l8 As Decimal = arr_data(23) / 1000
                            Dim kc15 As Decimal = arr_data(24) / 1000
                            Dim kc16 As Decimal = arr_data(25) / 1000
                            Dim l9 As Decimal = arr_data(26) / 1000
                            Dim kc17 As Decimal = arr_data(27) / 1000
                            Dim kc18 As Decimal = arr_data(28) / 1000
                            Dim l10 As Decimal = arr_data(29) / 1000
                            Dim kc19 As Decimal = arr_data(30) / 1000
                            Dim kc20 As Decimal = arr_data(31) / 1000
                            ' The factors are printed as scaled but unrounded, while the value
                            ' after the equals sign is rounded to three places. The printed
                            ' product of the factors can therefore differ from the shown result in
                            ' its last digits.
                            Bt2 = l1 & "*" & kc1 & "*" & kc2 & "+" & l2 & "*" & kc3 & "*" & kc4 & "+" & l3 & "*" & kc5 & "*" & kc6 & "+" & l4 & "*" & kc7 & "*" & kc8 & "+" & l5 & "*" & kc9 & "*" & kc10 & "+" & l6 & "*" & kc11 & "*" & kc12 & "+" & l7 & "*" & kc13 & "*" & kc14 & "+" & l8 & "*" & kc15 & "*" & kc16 & "+" & l9 & "*" & kc17 & "*" & kc18 & "+" & l10 & "*" & kc19 & "*" & kc20 & " = " & Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12 + l7 * kc13 * kc14 + l8 * kc15 * kc16 + l9 * kc17 * kc18 + l10 * kc19 * kc20, 3)
                            kq2 = Math.Round(l1 * kc1 * kc2 + l2 * kc3 * kc4 + l3 * kc5 * kc6 + l4 * kc7 * kc8 + l5 * kc9 * kc10 + l6 * kc11 * kc12 + l7 * kc13 * kc14 + l8 * kc15 * kc16 + l9 * kc17 * kc18 + l10 * kc19 * kc20, 3)
                            Bt1 = 2 & "*(" & l1 & "*(" & kc1 & "+" & kc2 & ")" & "+" & l2 & "*(" & kc3 & "+" & kc4 & ")" & "+" & l3 & "*(" & kc5 & "+" & kc6 & ")" & "+" & l4 & "*(" & kc7 & "+" & kc8 & ")" & "+" & l5 & "*(" & kc9 & "+" & kc10 & ")" & "+" & l6 & "*(" & kc11 & "+" & kc12 & ")" & "+" & l7 & "*(" & kc13 & "+" & kc14 & ")" & "+" & l8 & "*(" & kc15 & "+" & kc16 & ")" & "+" & l9 & "*(" & kc17 & "+" & kc18 & ")" & "+" & l10 & "*(" & kc19 & "+" & kc20 & "))" & " = " & Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12) + l7 * (kc13 + kc14) + l8 * (kc15 + kc16) + l9 * (kc17 + kc18) + l10 * (kc19 + kc20)), 3)
                            kq1 = Math.Round(2 * (l1 * (kc1 + kc2) + l2 * (kc3 + kc4) + l3 * (kc5 + kc6) + l4 * (kc7 + kc8) + l5 * (kc9 + kc10) + l6 * (kc11 + kc12) + l7 * (kc13 + kc14) + l8 * (kc15 + kc16) + l9 * (kc17 + kc18) + l10 * (kc19 + kc20)), 3)
                        End If
                        '----------------------------------------------
                        Dim data_table As New DataTable
                        ' A new table is built for the one line being reported, with a single
                        ' column named column1 that every row fills.
                        data_table.Columns.Add("column1")
                        ' Rows go in a fixed order: a title, two spacer rows holding a single
                        ' space, then heading and formula pairs. Counting from 0, the formula
                        ' texts sit at rows 4, 6, 8 and 10.
                        data_table.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN CỘT")
                        data_table.Rows.Add(" ")
                        data_table.Rows.Add(" ")
                        data_table.Rows.Add("1. Khối lượng bê tông cột (m3)")
                        ' The concrete volume row takes Bt2, the sum of length times size times
                        ' size over all segments.
                        data_table.Rows.Add(Bt2)
                        data_table.Rows.Add("2. Khối lượng ván khuôn cột (m2)")
                        ' The formwork row takes Bt1, the doubled sum of length times the pair of
                        ' sizes.
                        data_table.Rows.Add(Bt1)
                        data_table.Rows.Add("3. Sản xuất và lắp dựng cốt thép cột (kg)")
                        ' The reinforcement row takes Bt4, which is only field 0 of the XData
                        ' rounded to three places.
                        data_table.Rows.Add(Bt4)
                        data_table.Rows.Add("4. Khối lượng trát cột (m2)")
                        ' The plastering row reuses the formwork text Bt1 unchanged, so rows 6 and
                        ' 10 are identical.
                        data_table.Rows.Add(Bt1)
                        ket_qua = data_table
                        ' Returning here, inside both the loop and the Using block, disposes the
                        ' transaction and leaves any remaining selected objects unread.
                        Return ket_qua
                    End If
                End If
            Next
        End Using
        ' Reached when no selected Line carried the XData, in which case ket_qua is still Nothing.
        Return ket_qua
Loi_Du_Lieu:
        ' Err.Description is the message of the error that caused the jump, shown in a modal box
        ' before the method returns Nothing. The caller gets the same Nothing here as for a
        ' cancelled or empty selection.
        MsgBox(Err.Description)
        Return Nothing
    End Function

End Class

' Reads beam quantity data stored on a drawn AutoCAD line and turns it into a one-column table of
' estimate text. Create_Data_DAM prompts the user for a selection and opens the picked objects in
' a read transaction. It then takes the first Line whose extended data, under the application name
' in molDraw.XData_DAM, holds a "^"-separated record. Field 1 of that record sets how many
' (length, width) segment pairs are read, and every pair feeds the concrete volume, bottom
' formwork and side formwork formulas in the same pattern. The resulting strings fill fixed rows
' of a DataTable, which is returned at once, so later matching lines in the selection are never
' read.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Partial Public Class Xuat_Tien_luong_main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the table for the first qualifying line. It returns Nothing when the prompt is
    ''' cancelled, when the selection is empty, or when no selected Line carries the beam extended
    ''' data; in that last case the function runs off its end, which yields Nothing. Every field
    ''' from index 2 on is divided by 1000 before use, and every displayed result is rounded to
    ''' three decimal places with Math.Round.
    ''' </summary>
    Private Function Create_Data_DAM(ByVal originData As String) As DataTable
        ' The vk* strings hold the formula text written into the table. They start empty, so if
        ' field 1 falls outside 1 to 10, no branch runs and the formula rows come out as empty
        ' strings.
        Dim vkComment As String = ""
        Dim vkNgang As String = ""
        ' Numeric counterparts of the formula strings, assigned in each branch next to the text
        ' they match.
        Dim vkDienTich As Decimal
        Dim vkThanhVachComment As String = ""
        Dim vkThanhVachNgang As String = ""
        Dim vkThanhVachDienTich As Decimal
        ' decThep and Thep carry the steel figure, which comes only from field 0.
        Dim decThep As String = ""
        ' With On Error Resume Next, a statement that throws is skipped and the next one runs. A
        ' record with too few fields or a non-numeric field therefore leaves the affected variable
        ' at its earlier value (zero or empty for the first matching line) instead of stopping the
        ' command.
        On Error Resume Next
        Dim Thep As Decimal
        ' vStr holds the record split on "^". Index 0 is dai, index 1 is the pair-count selector
        ' and index 2 is the height; from index 3 on, the values alternate between length and
        ' width, two fields per pair.
        Dim vStr As String()
        Dim dai As Decimal
        ' Despite its declaration alongside the dimensions, rong is compared against 1 to 10 to
        ' pick a branch, so it acts as the number of segment pairs in the record.
        Dim rong As Decimal
        Dim cao As Decimal
        Dim caothep As Decimal
        Dim caotrutren As Decimal
        ' Dmtrenrong and sokhoangcat form the eighth pair (fields 17 and 18). They are scaled and
        ' multiplied exactly like the other pairs.
        Dim Dmtrenrong As Decimal
        Dim sokhoangcat As Decimal
        ' The doan7, doan9 and doan10 variables form the seventh, ninth and tenth pairs (fields
        ' 15–16, 19–20 and 21–22).
        Dim daidoan7 As Decimal
        Dim rongdoan7 As Decimal
        Dim daidoan9 As Decimal
        Dim rongdoan9 As Decimal
        Dim daidoan10 As Decimal
        Dim rongdoan10 As Decimal
        Dim daiphantren As Decimal
        Dim rongphantren As Decimal
        Dim daiphanday As Decimal
        Dim rongphanday As Decimal
        Dim daicatdamgiua As Decimal
        Dim rongcatdamgiua As Decimal
        Dim daicatdamtren As Decimal
        Dim rongcatdamtren As Decimal
        Dim chieudaithep As Decimal
        Dim chieudaiconglai As Decimal

        ' The editor of the active document supplies the selection prompt, so the command works
        ' only on whichever drawing is current.
        Dim edt As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' GetSelection with no filter lets the user pick any objects; the loop below does the
        ' filtering down to lines.
        Dim intRes As PromptSelectionResult = edt.GetSelection
        ' An OK status carries on and a cancel returns Nothing at once; any other status also
        ' falls through to the selection read below.
        If intRes.Status = PromptStatus.OK Then
        ElseIf intRes.Status = PromptStatus.Cancel Then
            Return Nothing
        End If
        ' The selection set supplies the object ids that are opened inside the transaction.
        Dim selSet As SelectionSet = intRes.Value
        ' An empty selection returns Nothing before any transaction is started.
        If selSet.Count = 0 Then Return Nothing
        ' This is the database of the same active document, so it owns every id in the selection.
        Dim db As Database = Application.DocumentManager.MdiActiveDocument.Database
        ' The transaction is used only to open objects for read and is never committed. Leaving
        ' the Using block disposes it, and that includes leaving through the Return inside it.
        Using actTrans As Transaction = db.TransactionManager.StartTransaction()
            ' Objects are visited in the selection set's order. The first one that yields a table
            ' ends the loop, so that object alone decides the output.
            For Each id As SelectedObject In selSet
                ' Each picked object is opened read-only as an Entity so that its runtime type can
                ' be checked.
                Dim acEnt As Entity = actTrans.GetObject(id.ObjectId, OpenMode.ForRead)
                ' The check compares the runtime type name exactly, so only plain Line entities
                ' pass. Polylines, arcs and any type derived from Line are skipped.
                If acEnt.GetType.Name = "Line" Then
                    Dim ent As Line = acEnt
                    ' The same object is opened a second time as a DBObject, and its extended data
                    ' is read from that handle.
                    Dim obj1 As DBObject = actTrans.GetObject(ent.ObjectId, OpenMode.ForRead)
                    ' Extended data is looked up under the application name in molDraw.XData_DAM.
                    ' A line with no data under that name gets Nothing back and is passed over by
                    ' the check below.
                    Dim rb As ResultBuffer = obj1.GetXDataForApplication(molDraw.XData_DAM)

                    ' Only lines carrying the beam data are parsed; other lines are skipped
                    ' without error and the loop moves on.
                    If (rb Is Nothing = False) Then
                        Dim originString As String = ""
                        ' Each string entry (type code 1000) overwrites originString, so when
                        ' there are several, the last one wins. Entries with other type codes,
                        ' such as the application name entry, are ignored.
                        For Each typedV As TypedValue In rb
                            If typedV.TypeCode = 1000 Then
                                originString = typedV.Value
                            End If
                        Next
                        ' Splitting on the "^" character gives one string per field. Two
                        ' separators in a row produce an empty field, which then fails numeric
                        ' conversion and falls under the error handling above.
                        vStr = originString.Split("^")
                        ' Field 0 is converted with CDbl and kept unscaled, unlike the fields
                        ' after it, and it is used only for the steel row. Both CDbl and the
                        ' implicit string-to-number conversions below parse numbers using the
                        ' current culture's format.
                        dai = CDbl(vStr(0))
                        ' The selector is compared exactly against whole numbers, so "2" or "2.0"
                        ' selects the two-pair branch, while "2.5" matches no branch at all.
                        rong = CDbl(vStr(1))
                        ' Dividing the field string by 1000 forces a numeric conversion; a height
                        ' of 300 becomes 0.3, for example.
                        cao = vStr(2) / 1000
                        ' Branch n reads fields 3 through 2n+2 as n (length, width) pairs and
                        ' builds three formulas: concrete = (sum of length×width)×height, bottom =
                        ' (sum of lengths)×height, and sides = 2×(sum of length×width). Branches 2
                        ' to 10 repeat this pattern with one more pair each time, so supporting a
                        ' new pair count means writing another branch in the same shape.
                        If rong = 1 Then
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            vkComment = "DẦM D"
                            ' The one-pair branch writes its formula as length*height*width
                            ' instead of the parenthesised form, but the value matches the general
                            ' rule. For example, "6000^1^300^5000^220" gives "5*0.3*0.22 = 0.33".
                            vkNgang = daiphantren & "*" & cao & "*" & rongphantren & " = " & Math.Round((daiphantren * cao * rongphantren), 3)
                            vkDienTich = Math.Round((daiphantren * cao * rongphantren), 3)

                            ' For the same record, the bottom formula reads "0.3*5 = 1.5", again
                            ' written with height first.
                            vkThanhVachComment = cao & "*" & daiphantren & " = " & Math.Round(cao * daiphantren, 3)
                            ' For the same record, the side formula reads "2*0.22*5 = 2.2".
                            vkThanhVachNgang = 2 & "*" & rongphantren & "*" & daiphantren & " = " & Math.Round(((2) * rongphantren * daiphantren), 3)
                            ' The two parts are rounded separately and then added (2.2 + 1.5 = 3.7
                            ' in the example), so the total can differ in the last place from
                            ' rounding the exact sum.
                            vkThanhVachDienTich = Math.Round(((2) * rongphantren * daiphantren), 3) + Math.Round(cao * daiphantren, 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            ' The steel row repeats the rounded field 0 on both sides of the
                            ' equals sign; a field 0 of 5000 gives "5000 = 5000".
                            Thep = Math.Round(dai, 3)
                        ElseIf rong = 2 Then
                            ' The two-pair case reads fields 3 to 6 as (daiphantren, rongphantren)
                            ' and (daiphanday, rongphanday).
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            daiphanday = vStr(5) / 1000
                            rongphanday = vStr(6) / 1000
                            vkComment = "DẦM D"
                            ' Take the record "5000^2^300^4000^220^3000^200": the height is 0.3
                            ' and the pairs are (4, 0.22) and (3, 0.2). Then 0.88 + 0.6 = 1.48,
                            ' and 1.48 × 0.3 gives "(4*0.22+3*0.2)*0.3 = 0.444". Values print
                            ' without trailing zeros from the division, so 4000 shows as 4.
                            vkNgang = "(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & ")*" & cao & " = " & Math.Round((daiphantren * rongphantren + daiphanday * rongphanday) * cao, 3)
                            vkDienTich = Math.Round((daiphantren * rongphantren + daiphanday * rongphanday) * cao, 3)

                            ' The same record gives a bottom formula of "(4+3)*0.3 = 2.1", because
                            ' only the first member of each pair is summed.
                            vkThanhVachComment = "(" & daiphantren & "+" & daiphanday & ")*" & cao & " = " & Math.Round((daiphantren + daiphanday) * cao, 3)
                            ' The same record gives 2 × 1.48, written as "2*(4*0.22+3*0.2) =
                            ' 2.96".
                            vkThanhVachNgang = 2 & "*(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & ") = " & Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday)), 3)
                            vkThanhVachDienTich = Math.Round((daiphantren + daiphanday) * cao, 3) + Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday)), 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            Thep = Math.Round(dai, 3)
                        ElseIf rong = 3 Then
                            ' The three-pair case reads fields 3 to 8, with daicatdamgiua and
                            ' rongcatdamgiua as the third pair.
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            daiphanday = vStr(5) / 1000
                            rongphanday = vStr(6) / 1000
                            daicatdamgiua = vStr(7) / 1000
                            rongcatdamgiua = vStr(8) / 1000
                            vkComment = "DẦM D"
                            vkNgang = "(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & ")*" & cao & " = " & Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua) * cao, 3)
                            vkDienTich = Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua) * cao, 3)

                            vkThanhVachComment = "(" & daiphantren & "+" & daiphanday & "+" & daicatdamgiua & ")*" & cao & " = " & Math.Round((daiphantren + daiphanday + daicatdamgiua) * cao, 3)
                            vkThanhVachNgang = 2 & "*(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & ") = " & Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua)), 3)
                            vkThanhVachDienTich = Math.Round((daiphantren + daiphanday + daicatdamgiua) * cao, 3) + Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua)), 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            Thep = Math.Round(dai, 3)
                        ElseIf rong = 4 Then
                            ' The four-pair case reads fields 3 to 10, adding daicatdamtren and
                            ' rongcatdamtren from fields 9 and 10.
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            daiphanday = vStr(5) / 1000
                            rongphanday = vStr(6) / 1000
                            daicatdamgiua = vStr(7) / 1000
                            rongcatdamgiua = vStr(8) / 1000
                            daicatdamtren = vStr(9) / 1000
                            rongcatdamtren = vStr(10) / 1000
                            vkComment = "DẦM D"
                            vkNgang = "(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & ")*" & cao & " = " & Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren) * cao, 3)
                            vkDienTich = Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren) * cao, 3)

                            vkThanhVachComment = "(" & daiphantren & "+" & daiphanday & "+" & daicatdamgiua & "+" & daicatdamtren & ")*" & cao & " = " & Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren) * cao, 3)
                            vkThanhVachNgang = 2 & "*(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & ") = " & Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren)), 3)
                            ' In this branch the side total comes first in the sum; the order of
                            ' the two rounded parts does not change the result.
                            vkThanhVachDienTich = Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren)), 3) + Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren) * cao, 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            Thep = Math.Round(dai, 3)
                        ElseIf rong = 5 Then
                            ' The five-pair case reads fields 3 to 12, with fields 11 and 12
                            ' forming the fifth pair.
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            daiphanday = vStr(5) / 1000
                            rongphanday = vStr(6) / 1000
                            daicatdamgiua = vStr(7) / 1000
                            rongcatdamgiua = vStr(8) / 1000
                            daicatdamtren = vStr(9) / 1000
                            rongcatdamtren = vStr(10) / 1000
                            chieudaithep = vStr(11) / 1000
                            chieudaiconglai = vStr(12) / 1000
                            vkComment = "DẦM D"
                            vkNgang = "(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & ")*" & cao & " = " & Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai) * cao, 3)
                            vkDienTich = Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai) * cao, 3)

                            vkThanhVachComment = "(" & daiphantren & "+" & daiphanday & "+" & daicatdamgiua & "+" & daicatdamtren & "+" & chieudaithep & ")*" & cao & " = " & Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep) * cao, 3)
                            vkThanhVachNgang = 2 & "*(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & ") = " & Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai)), 3)
                            vkThanhVachDienTich = Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep) * cao, 3) + Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai)), 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            Thep = Math.Round(dai, 3)
                        ElseIf rong = 6 Then
                            ' The six-pair case reads fields 3 to 14, with caothep and caotrutren
                            ' forming the sixth pair. Both are divided by 1000 like the rest.
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            daiphanday = vStr(5) / 1000
                            rongphanday = vStr(6) / 1000
                            daicatdamgiua = vStr(7) / 1000
                            rongcatdamgiua = vStr(8) / 1000
                            daicatdamtren = vStr(9) / 1000
                            rongcatdamtren = vStr(10) / 1000
                            chieudaithep = vStr(11) / 1000
                            chieudaiconglai = vStr(12) / 1000
                            caothep = vStr(13) / 1000
                            caotrutren = vStr(14) / 1000
                            vkComment = "DẦM D"
                            vkNgang = "(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & ")*" & cao & " = " & Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren) * cao, 3)
                            vkDienTich = Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren) * cao, 3)

                            vkThanhVachComment = "(" & daiphantren & "+" & daiphanday & "+" & daicatdamgiua & "+" & daicatdamtren & "+" & chieudaithep & "+" & caothep & ")*" & cao & " = " & Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep) * cao, 3)
                            vkThanhVachNgang = 2 & "*(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & ") = " & Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren)), 3)
                            vkThanhVachDienTich = Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren)), 3) + Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep) * cao, 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            Thep = Math.Round(dai, 3)
                        ElseIf rong = 7 Then
                            ' The seven-pair case reads fields 3 to 16, with daidoan7 and
                            ' rongdoan7 as the seventh pair.
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            daiphanday = vStr(5) / 1000
                            rongphanday = vStr(6) / 1000
                            daicatdamgiua = vStr(7) / 1000
                            rongcatdamgiua = vStr(8) / 1000
                            daicatdamtren = vStr(9) / 1000
                            rongcatdamtren = vStr(10) / 1000
                            chieudaithep = vStr(11) / 1000
                            chieudaiconglai = vStr(12) / 1000
                            caothep = vStr(13) / 1000
                            caotrutren = vStr(14) / 1000
                            daidoan7 = vStr(15) / 1000
                            rongdoan7 = vStr(16) / 1000
                            vkComment = "DẦM D"
                            vkNgang = "(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & "+" & daidoan7 & "*" & rongdoan7 & ")*" & cao & " = " & Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7) * cao, 3)
                            vkDienTich = Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7) * cao, 3)

                            vkThanhVachComment = "(" & daiphantren & "+" & daiphanday & "+" & daicatdamgiua & "+" & daicatdamtren & "+" & chieudaithep & "+" & caothep & "+" & daidoan7 & ")*" & cao & " = " & Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep + daidoan7) * cao, 3)
                            vkThanhVachNgang = 2 & "*(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & "+" & daidoan7 & "*" & rongdoan7 & ") = " & Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7)), 3)
                            vkThanhVachDienTich = Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7)), 3) + Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep + daidoan7) * cao, 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            Thep = Math.Round(dai, 3)
                        ElseIf rong = 8 Then
                            ' The eight-pair case reads fields 3 to 18. sokhoangcat is also
                            ' divided by 1000 and multiplied as the width of its pair.
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            daiphanday = vStr(5) / 1000
                            rongphanday = vStr(6) / 1000
                            daicatdamgiua = vStr(7) / 1000
                            rongcatdamgiua = vStr(8) / 1000
                            daicatdamtren = vStr(9) / 1000
                            rongcatdamtren = vStr(10) / 1000
                            chieudaithep = vStr(11) / 1000
                            chieudaiconglai = vStr(12) / 1000
                            caothep = vStr(13) / 1000
                            caotrutren = vStr(14) / 1000
                            daidoan7 = vStr(15) / 1000
                            rongdoan7 = vStr(16) / 1000
                            Dmtrenrong = vStr(17) / 1000
                            sokhoangcat = vStr(18) / 1000
                            vkComment = "DẦM D"
                            vkNgang = "(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & "+" & daidoan7 & "*" & rongdoan7 & "+" & Dmtrenrong & "*" & sokhoangcat & ")*" & cao & " = " & Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat) * cao, 3)
                            vkDienTich = Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat) * cao, 3)

                            ' The bottom formula sums only the first member of each pair, so
                            ' Dmtrenrong is counted here and sokhoangcat is not.
                            vkThanhVachComment = "(" & daiphantren & "+" & daiphanday & "+" & daicatdamgiua & "+" & daicatdamtren & "+" & chieudaithep & "+" & caothep & "+" & daidoan7 & "+" & Dmtrenrong & ")*" & cao & " = " & Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep + daidoan7 + Dmtrenrong) * cao, 3)
                            vkThanhVachNgang = 2 & "*(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & "+" & daidoan7 & "*" & rongdoan7 & "+" & Dmtrenrong & "*" & sokhoangcat & ") = " & Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat)), 3)
                            vkThanhVachDienTich = Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat)), 3) + Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep + daidoan7 + Dmtrenrong) * cao, 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            Thep = Math.Round(dai, 3)
                        ElseIf rong = 9 Then
                            ' The nine-pair case reads fields 3 to 20, with daidoan9 and rongdoan9
                            ' as the ninth pair.
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            daiphanday = vStr(5) / 1000
                            rongphanday = vStr(6) / 1000
                            daicatdamgiua = vStr(7) / 1000
                            rongcatdamgiua = vStr(8) / 1000
                            daicatdamtren = vStr(9) / 1000
                            rongcatdamtren = vStr(10) / 1000
                            chieudaithep = vStr(11) / 1000
                            chieudaiconglai = vStr(12) / 1000
                            caothep = vStr(13) / 1000
                            caotrutren = vStr(14) / 1000
                            daidoan7 = vStr(15) / 1000
                            rongdoan7 = vStr(16) / 1000
                            Dmtrenrong = vStr(17) / 1000
                            sokhoangcat = vStr(18) / 1000
                            daidoan9 = vStr(19) / 1000
                            rongdoan9 = vStr(20) / 1000
                            vkComment = "DẦM D"
                            vkNgang = "(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & "+" & daidoan7 & "*" & rongdoan7 & "+" & Dmtrenrong & "*" & sokhoangcat & "+" & daidoan9 & "*" & rongdoan9 & ")*" & cao & " = " & Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat + daidoan9 * rongdoan9) * cao, 3)
                            vkDienTich = Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat + daidoan9 * rongdoan9) * cao, 3)

                            vkThanhVachComment = "(" & daiphantren & "+" & daiphanday & "+" & daicatdamgiua & "+" & daicatdamtren & "+" & chieudaithep & "+" & caothep & "+" & daidoan7 & "+" & Dmtrenrong & "+" & daidoan9 & ")*" & cao & " = " & Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep + daidoan7 + Dmtrenrong + daidoan9) * cao, 3)
                            vkThanhVachNgang = 2 & "*(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & "+" & daidoan7 & "*" & rongdoan7 & "+" & Dmtrenrong & "*" & sokhoangcat & "+" & daidoan9 & "*" & rongdoan9 & ") = " & Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat + daidoan9 * rongdoan9)), 3)
                            vkThanhVachDienTich = Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat + daidoan9 * rongdoan9)), 3) + Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep + daidoan7 + Dmtrenrong + daidoan9) * cao, 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            Thep = Math.Round(dai, 3)
                        ElseIf rong = 10 Then
                            ' The ten-pair case reads fields 3 to 22, the largest record this
                            ' method handles. Fields beyond index 22 are ignored, and any selector
                            ' above 10 matches no branch.
                            daiphantren = vStr(3) / 1000
                            rongphantren = vStr(4) / 1000
                            daiphanday = vStr(5) / 1000
                            rongphanday = vStr(6) / 1000
                            daicatdamgiua = vStr(7) / 1000
                            rongcatdamgiua = vStr(8) / 1000
                            daicatdamtren = vStr(9) / 1000
                            rongcatdamtren = vStr(10) / 1000
                            chieudaithep = vStr(11) / 1000
                            chieudaiconglai = vStr(12) / 1000
                            caothep = vStr(13) / 1000
                            caotrutren = vStr(14) / 1000
                            daidoan7 = vStr(15) / 1000
                            rongdoan7 = vStr(16) / 1000
                            Dmtrenrong = vStr(17) / 1000
                            sokhoangcat = vStr(18) / 1000
                            daidoan9 = vStr(19) / 1000
                            rongdoan9 = vStr(20) / 1000
                            daidoan10 = vStr(21) / 1000
                            rongdoan10 = vStr(22) / 1000
                            vkComment = "DẦM D"
                            vkNgang = "(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & "+" & daidoan7 & "*" & rongdoan7 & "+" & Dmtrenrong & "*" & sokhoangcat & "+" & daidoan9 & "*" & rongdoan9 & "+" & daidoan10 & "*" & rongdoan10 & ")*" & cao & " = " & Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat + daidoan9 * rongdoan9 + daidoan10 * rongdoan10) * cao, 3)
                            vkDienTich = Math.Round((daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat + daidoan9 * rongdoan9 + daidoan10 * rongdoan10) * cao, 3)

                            vkThanhVachComment = "(" & daiphantren & "+" & daiphanday & "+" & daicatdamgiua & "+" & daicatdamtren & "+" & chieudaithep & "+" & caothep & "+" & daidoan7 & "+" & Dmtrenrong & "+" & daidoan9 & "+" & daidoan10 & ")*" & cao & " = " & Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep + daidoan7 + Dmtrenrong + daidoan9 + daidoan10) * cao, 3)
                            vkThanhVachNgang = 2 & "*(" & daiphantren & "*" & rongphantren & "+" & daiphanday & "*" & rongphanday & "+" & daicatdamgiua & "*" & rongcatdamgiua & "+" & daicatdamtren & "*" & rongcatdamtren & "+" & chieudaithep & "*" & chieudaiconglai & "+" & caothep & "*" & caotrutren & "+" & daidoan7 & "*" & rongdoan7 & "+" & Dmtrenrong & "*" & sokhoangcat & "+" & daidoan9 & "*" & rongdoan9 & "+" & daidoan10 & "*" & rongdoan10 & ") = " & Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat + daidoan9 * rongdoan9 + daidoan10 * rongdoan10)), 3)
                            vkThanhVachDienTich = Math.Round(((2) * (daiphantren * rongphantren + daiphanday * rongphanday + daicatdamgiua * rongcatdamgiua + daicatdamtren * rongcatdamtren + chieudaithep * chieudaiconglai + caothep * caotrutren + daidoan7 * rongdoan7 + Dmtrenrong * sokhoangcat + daidoan9 * rongdoan9 + daidoan10 * rongdoan10)), 3) + Math.Round((daiphantren + daiphanday + daicatdamgiua + daicatdamtren + chieudaithep + caothep + daidoan7 + Dmtrenrong + daidoan9 + daidoan10) * cao, 3)
                            'Xuất thép
                            decThep = Math.Round(dai, 3) & " = " & Math.Round(dai, 3)
                            Thep = Math.Round(dai, 3)
                        End If
                        'Create DATA raw - INPUT
                        Dim dtSource As New DataTable
                        ' The table has a single text column named "column1", and each row holds
                        ' one line of the estimate, whether a title or a formula.
                        dtSource.Columns.Add("column1")
                        '0
                        dtSource.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN DẦM")
                        dtSource.Rows.Add(" ")
                        dtSource.Rows.Add(" ")
                        '1
                        dtSource.Rows.Add("1. Khối lượng bê tông dầm (đã trừ cột) (m3)")
                        ' Section 1 shows the concrete volume formula together with its rounded
                        ' result.
                        dtSource.Rows.Add(vkNgang)
                        '2
                        dtSource.Rows.Add("2. Khối lượng ván khuôn dầm (đã trừ cột) (m2)")
                        ' Section 2 lists the bottom formula under "- Đáy dầm" and the doubled
                        ' side formula under "- Thành dầm".
                        dtSource.Rows.Add("- Đáy dầm")
                        dtSource.Rows.Add(vkThanhVachComment)
                        dtSource.Rows.Add("- Thành dầm")
                        dtSource.Rows.Add(vkThanhVachNgang)
                        '3
                        dtSource.Rows.Add("3. Sản xuất và lắp dựng cốt thép dầm (kg)")
                        ' Section 3 shows the steel row built from field 0.
                        dtSource.Rows.Add(decThep)
                        '4
                        dtSource.Rows.Add("4. Khối lượng trát dầm  (đã trừ cột) (m2)")
                        ' Section 4 repeats the same two formwork strings as section 2, so
                        ' changing a formula above changes both sections.
                        dtSource.Rows.Add("- Đáy dầm")
                        dtSource.Rows.Add(vkThanhVachComment)
                        dtSource.Rows.Add("- Thành dầm")
                        dtSource.Rows.Add(vkThanhVachNgang)
                        ' Returning here ends the method at the first line that has beam data and
                        ' disposes the transaction. The table always has 17 rows, whatever the
                        ' pair count.
                        Return dtSource
                    End If
                End If
            Next
        End Using
    End Function
End Class

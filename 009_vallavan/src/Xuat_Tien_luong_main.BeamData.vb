' Builds a one-column quantity takeoff table for a beam from data attached to a line the user
' picks in the active AutoCAD drawing. Create_Data_DAM prompts for a selection and opens each
' picked object read-only inside one transaction. For each plain Line it reads the caret-separated
' string stored in the line's extended data under the application name held in molDraw.XData_DAM.
' That string carries one leading value, a segment count, a length and one width/depth pair per
' segment. The method turns these into formula text for concrete volume and for bottom and side
' formwork, then returns them as rows under fixed Vietnamese headings.
Imports Excel = Microsoft.Office.Interop.Excel
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Partial Public Class Xuat_Tien_luong_main
    Inherits Form

    ''' <summary>
    ''' Returns the table for the first selected Line that has XData under molDraw.XData_DAM. It
    ''' returns Nothing if the user cancels, selects nothing, or no picked line has that XData.
    ''' Objects are only opened ForRead, so the drawing is not changed.
    ''' </summary>
    Private Function Create_Data_DAM(ByVal originData As String) As DataTable
        ' Never assigned, so every early Return below hands back Nothing, and callers must test
        ' for it.
        Dim dtreturn As DataTable
        Dim datadam As String = ""
        ' Formula text for the concrete volume, for example "(0.22*0.3+0.2*0.4)*5 = 0.73", written
        ' as the row under heading 1.
        Dim soluongdambetong As String = ""
        ' Numeric volume equal to the result shown at the end of soluongdambetong, rounded to 3
        ' decimals.
        Dim tongthetichbetongdam As Decimal
        ' Bottom plus side formwork area, with each part rounded to 3 decimals before they are
        ' added.
        Dim matvanthanhdam As Decimal

        ' Bottom formwork formula text; it is written under both heading 2 and heading 4.
        Dim strvandaydam As String = ""
        ' Side formwork formula text; like strvandaydam, it appears under headings 2 and 4.
        Dim strvanthanhdam As String = ""

        'diện tích trát dầm
        Dim strdatraddam As String = ""
        ' Holds field 0 rounded to 3 decimals; unlike the other dimensions, it is not divided by
        ' 1000.
        Dim dientichtraddam As Decimal

        ' From here on, any runtime error is passed over and execution resumes at the next
        ' statement. This covers a field missing from the XData string or text that will not
        ' convert to a number. A Dim whose initializer fails keeps its default of 0, which is how
        ' short or malformed data becomes zero terms or reaches the Else branch.
        On Error Resume Next

        ' Works against whichever drawing is active when the method runs; the selection, database
        ' and transaction all come from that one document.
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim acCurEd As Editor = acDoc.Editor
        ' Prompts with no selection filter, so any object can be picked; anything that is not a
        ' Line is skipped further down.
        Dim aPromptSelectionResult As PromptSelectionResult = acCurEd.GetSelection()

        ' Only a Cancel result returns early here. OK has an empty branch and simply falls
        ' through, as does any other status.
        If aPromptSelectionResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

        ElseIf aPromptSelectionResult.Status = Autodesk.AutoCAD.EditorInput.PromptStatus.Cancel Then
            Return dtreturn
        End If
        Dim sset As SelectionSet = aPromptSelectionResult.Value

        ' An empty selection returns Nothing, the same as a cancel.
        If sset.Count = 0 Then
            Return dtreturn
        End If

        ' Same active document as acDoc, reached again through DocumentManager.
        Dim acCurDb As Database = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
        ' The transaction is disposed at End Using without Commit. Because every object is opened
        ' ForRead, this only releases them. Leaving the block through Return still disposes it.
        Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
            ' Iterates in selection order, and the first qualifying line decides the result.
            For Each objID As SelectedObject In sset
                ' Every picked object must be opened to test its type; each open belongs to
                ' acTrans.
                Dim obj As Entity = acTrans.GetObject(objID.ObjectId, OpenMode.ForRead)
                ' Compares the runtime type name exactly, so only plain Line entities pass.
                ' Polylines, arcs and any type derived from Line are skipped without notice.
                If obj.GetType().Name = "Line" Then
                    Dim Line1 As Line = obj
                    ' Opens the same object id again, as a DBObject, to read its extended data.
                    Dim lineObject As DBObject = acTrans.GetObject(Line1.ObjectId, OpenMode.ForRead)
                    ' Returns Nothing when the line has no XData registered under this application
                    ' name, and the line is then skipped.
                    Dim XData As ResultBuffer = lineObject.GetXDataForApplication(molDraw.XData_DAM)

                    If Not XData Is Nothing Then
                        ' Stays empty if the XData has no string entry. Splitting "" yields one
                        ' empty field, both conversions fail, the count stays 0 and the Else
                        ' branch is taken.
                        Dim s As String = ""
                        ' Scans every typed value; when there is more than one string entry, the
                        ' last one wins.
                        For Each item As TypedValue In XData
                            ' Type code 1000 is the extended-data group code for a string value.
                            ' The application name entry (1001) and any other codes are ignored.
                            If item.TypeCode = 1000 Then
                                s = item.Value
                            End If
                        Next

                        ' Expected layout: field 0 is cao, field 1 the segment count N and field 2
                        ' the length. Then come N width/depth pairs at indices 3+2(i-1) and
                        ' 4+2(i-1), so a count of N needs 3+2N fields. Example:
                        ' "12.5^2^5000^220^300^200^400" gives N=2, length 5, and pairs (0.22, 0.3)
                        ' and (0.2, 0.4).
                        Dim strsplit As String() = s.Split("^")
                        ' CDbl parses with the current culture's number format, then the value is
                        ' widened to Decimal; it is used unscaled.
                        Dim cao As Decimal = CDbl(strsplit(0))
                        ' Chooses the branch below. Only whole values 1 to 10 have a branch;
                        ' anything else, including a failed conversion left at 0, falls to the
                        ' empty Else.
                        Dim songuyen As Decimal = CDbl(strsplit(1))
                        ' The string is converted to a number implicitly for the division. Every
                        ' width and depth below is scaled by 1000 the same way, so products come
                        ' out in the m3 and m2 units named in the headings; 5000 gives 5.
                        Dim chieudai As Decimal = strsplit(2) / 1000
                        ' Single segment; the formulas below are the one-pair case of the sums
                        ' used in the later branches.
                        If songuyen = 1 Then

                            ' Width and depth of the only section, read from fields 3 and 4.
                            Dim rong As Decimal = strsplit(3) / 1000
                            Dim dayco As Decimal = strsplit(4) / 1000
                            datadam = "DẦM D"
                            ' Volume is width times length times depth. The text joins the factors
                            ' with * and ends with the result rounded to 3 decimals. Numbers are
                            ' formatted with the current culture, so the decimal separator may be
                            ' a comma.
                            soluongdambetong = rong & "*" & chieudai & "*" & dayco & " = " & Math.Round((rong * chieudai * dayco), 3)
                            ' Math.Round on a Decimal rounds a midpoint to the even digit, so
                            ' 0.0125 becomes 0.012.
                            tongthetichbetongdam = Math.Round((rong * chieudai * dayco), 3)


                            ' Bottom formwork is length times width, e.g. 5*0.22 = 1.1.
                            strvandaydam = chieudai & "*" & rong & " = " & Math.Round((chieudai * rong), 3)

                            ' Side formwork text is 2 times depth times width, with the 2 written
                            ' as a literal before the factors; 2*0.3*0.22 = 0.132.
                            strvanthanhdam = 2 & "*" & dayco & "*" & rong & " = " & Math.Round((2 * dayco * rong), 3)
                            ' Adds the separately rounded side and bottom areas: 0.132 + 1.1 =
                            ' 1.232 for width 0.22, depth 0.3 and length 5.
                            matvanthanhdam = Math.Round((2 * dayco * rong), 3) + Math.Round((chieudai * rong), 3)


                            ' The same rounded value is placed on both sides of the =, giving text
                            ' such as "12.5 = 12.5"; every branch sets it the same way.
                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)

                        ElseIf songuyen = 2 Then

                            ' Two segments, with pairs read from fields 3-4 and 5-6.
                            Dim rong1 As Decimal = strsplit(3) / 1000
                            Dim dayco1 As Decimal = strsplit(4) / 1000
                            Dim rong2 As Decimal = strsplit(5) / 1000
                            Dim dayco2 As Decimal = strsplit(6) / 1000
                            datadam = "DẦM D"
                            ' Volume sums width times depth over the segments and multiplies by
                            ' length: (0.22*0.3+0.2*0.4)*5 = (0.066+0.08)*5 = 0.73.
                            soluongdambetong = "(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & ")*" & chieudai & " = " & Math.Round(((rong1 * dayco1 + rong2 * dayco2) * chieudai), 3)
                            tongthetichbetongdam = Math.Round(((rong1 * dayco1 + rong2 * dayco2) * chieudai), 3)


                            ' Bottom formwork is the summed widths times length: (0.22+0.2)*5 =
                            ' 2.1.
                            strvandaydam = "(" & rong1 & "+" & rong2 & ")*" & chieudai & " = " & Math.Round(((rong1 + rong2) * chieudai), 3)

                            ' Side formwork is twice the summed width-times-depth products:
                            ' 2*(0.066+0.08) = 0.292.
                            strvanthanhdam = 2 & "*(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & ") = " & Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2)), 3)
                            ' Adds the two rounded parts: 2.1 + 0.292 = 2.392.
                            matvanthanhdam = Math.Round((rong1 + rong2) * chieudai, 3) + Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2)), 3)

                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)


                        ElseIf songuyen = 3 Then


                            ' Branches 3 to 10 repeat the two-segment formulas with one more pair
                            ' each. Branch N reads fields 3 through 2+2N, here 3 to 8.
                            Dim rong1 As Decimal = strsplit(3) / 1000
                            Dim dayco1 As Decimal = strsplit(4) / 1000
                            Dim rong2 As Decimal = strsplit(5) / 1000
                            Dim dayco2 As Decimal = strsplit(6) / 1000
                            Dim rong3 As Decimal = strsplit(7) / 1000
                            Dim dayco3 As Decimal = strsplit(8) / 1000
                            datadam = "DẦM D"
                            ' Three-term sum of width times depth, multiplied by length, in the
                            ' same shape as the two-segment volume.
                            soluongdambetong = "(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & ")*" & chieudai & " = " & Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3) * chieudai), 3)
                            tongthetichbetongdam = Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3) * chieudai), 3)


                            strvandaydam = "(" & rong1 & "+" & rong2 & "+" & rong3 & ")*" & chieudai & " = " & Math.Round(((rong1 + rong2 + rong3) * chieudai), 3)

                            strvanthanhdam = 2 & "*(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & ") = " & Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3)), 3)
                            matvanthanhdam = Math.Round(((rong1 + rong2 + rong3) * chieudai), 3) + Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3)), 3)

                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)

                        ElseIf songuyen = 4 Then


                            ' Four segments, read from fields 3 to 10.
                            Dim rong1 As Decimal = strsplit(3) / 1000
                            Dim dayco1 As Decimal = strsplit(4) / 1000
                            Dim rong2 As Decimal = strsplit(5) / 1000
                            Dim dayco2 As Decimal = strsplit(6) / 1000
                            Dim rong3 As Decimal = strsplit(7) / 1000
                            Dim dayco3 As Decimal = strsplit(8) / 1000
                            Dim rong4 As Decimal = strsplit(9) / 1000
                            Dim dayco4 As Decimal = strsplit(10) / 1000
                            datadam = "DẦM D"
                            soluongdambetong = "(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & ")*" & chieudai & " = " & Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4) * chieudai), 3)
                            tongthetichbetongdam = Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4) * chieudai), 3)


                            strvandaydam = "(" & rong1 & "+" & rong2 & "+" & rong3 & "+" & rong4 & ")*" & chieudai & " = " & Math.Round(((rong1 + rong2 + rong3 + rong4) * chieudai), 3)

                            strvanthanhdam = 2 & "*(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & ") = " & Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4)), 3)
                            ' The side part is added first here; the total matches the other
                            ' branches because both terms are rounded before the addition.
                            matvanthanhdam = Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4)), 3) + Math.Round(((rong1 + rong2 + rong3 + rong4) * chieudai), 3)

                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)


                        ElseIf songuyen = 5 Then

                            ' Five segments, read from fields 3 to 12.
                            Dim rong1 As Decimal = strsplit(3) / 1000
                            Dim dayco1 As Decimal = strsplit(4) / 1000
                            Dim rong2 As Decimal = strsplit(5) / 1000
                            Dim dayco2 As Decimal = strsplit(6) / 1000
                            Dim rong3 As Decimal = strsplit(7) / 1000
                            Dim dayco3 As Decimal = strsplit(8) / 1000
                            Dim rong4 As Decimal = strsplit(9) / 1000
                            Dim dayco4 As Decimal = strsplit(10) / 1000
                            Dim rong5 As Decimal = strsplit(11) / 1000
                            Dim dayco5 As Decimal = strsplit(12) / 1000
                            datadam = "DẦM D"
                            soluongdambetong = "(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & ")*" & chieudai & " = " & Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5) * chieudai), 3)
                            tongthetichbetongdam = Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5) * chieudai), 3)


                            strvandaydam = "(" & rong1 & "+" & rong2 & "+" & rong3 & "+" & rong4 & "+" & rong5 & ")*" & chieudai & " = " & Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5) * chieudai), 3)

                            strvanthanhdam = 2 & "*(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & ") = " & Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5)), 3)
                            matvanthanhdam = Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5) * chieudai), 3) + Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5)), 3)

                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)
                        ElseIf songuyen = 6 Then

                            ' Six segments, read from fields 3 to 14.
                            Dim rong1 As Decimal = strsplit(3) / 1000
                            Dim dayco1 As Decimal = strsplit(4) / 1000
                            Dim rong2 As Decimal = strsplit(5) / 1000
                            Dim dayco2 As Decimal = strsplit(6) / 1000
                            Dim rong3 As Decimal = strsplit(7) / 1000
                            Dim dayco3 As Decimal = strsplit(8) / 1000
                            Dim rong4 As Decimal = strsplit(9) / 1000
                            Dim dayco4 As Decimal = strsplit(10) / 1000
                            Dim rong5 As Decimal = strsplit(11) / 1000
                            Dim dayco5 As Decimal = strsplit(12) / 1000
                            Dim rong6 As Decimal = strsplit(13) / 1000
                            Dim dayco6 As Decimal = strsplit(14) / 1000
                            datadam = "DẦM D"
                            soluongdambetong = "(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & ")*" & chieudai & " = " & Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6) * chieudai), 3)
                            tongthetichbetongdam = Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6) * chieudai), 3)


                            strvandaydam = "(" & rong1 & "+" & rong2 & "+" & rong3 & "+" & rong4 & "+" & rong5 & "+" & rong6 & ")*" & chieudai & " = " & Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6) * chieudai), 3)

                            strvanthanhdam = 2 & "*(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & ") = " & Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6)), 3)
                            matvanthanhdam = Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6)), 3) + Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6) * chieudai), 3)

                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)

                        ElseIf songuyen = 7 Then

                            ' Seven segments, read from fields 3 to 16.
                            Dim rong1 As Decimal = strsplit(3) / 1000
                            Dim dayco1 As Decimal = strsplit(4) / 1000
                            Dim rong2 As Decimal = strsplit(5) / 1000
                            Dim dayco2 As Decimal = strsplit(6) / 1000
                            Dim rong3 As Decimal = strsplit(7) / 1000
                            Dim dayco3 As Decimal = strsplit(8) / 1000
                            Dim rong4 As Decimal = strsplit(9) / 1000
                            Dim dayco4 As Decimal = strsplit(10) / 1000
                            Dim rong5 As Decimal = strsplit(11) / 1000
                            Dim dayco5 As Decimal = strsplit(12) / 1000
                            Dim rong6 As Decimal = strsplit(13) / 1000
                            Dim dayco6 As Decimal = strsplit(14) / 1000
                            Dim rong7 As Decimal = strsplit(15) / 1000
                            Dim dayco7 As Decimal = strsplit(16) / 1000
                            datadam = "DẦM D"
                            soluongdambetong = "(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & "+" & rong7 & "*" & dayco7 & ")*" & chieudai & " = " & Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7) * chieudai), 3)
                            tongthetichbetongdam = Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7) * chieudai), 3)


                            strvandaydam = "(" & rong1 & "+" & rong2 & "+" & rong3 & "+" & rong4 & "+" & rong5 & "+" & rong6 & "+" & rong7 & ")*" & chieudai & " = " & Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6 + rong7) * chieudai), 3)

                            strvanthanhdam = 2 & "*(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & "+" & rong7 & "*" & dayco7 & ") = " & Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7)), 3)
                            matvanthanhdam = Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7)), 3) + Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6 + rong7) * chieudai), 3)

                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)

                        ElseIf songuyen = 8 Then

                            ' Eight segments, read from fields 3 to 18.
                            Dim rong1 As Decimal = strsplit(3) / 1000
                            Dim dayco1 As Decimal = strsplit(4) / 1000
                            Dim rong2 As Decimal = strsplit(5) / 1000
                            Dim dayco2 As Decimal = strsplit(6) / 1000
                            Dim rong3 As Decimal = strsplit(7) / 1000
                            Dim dayco3 As Decimal = strsplit(8) / 1000
                            Dim rong4 As Decimal = strsplit(9) / 1000
                            Dim dayco4 As Decimal = strsplit(10) / 1000
                            Dim rong5 As Decimal = strsplit(11) / 1000
                            Dim dayco5 As Decimal = strsplit(12) / 1000
                            Dim rong6 As Decimal = strsplit(13) / 1000
                            Dim dayco6 As Decimal = strsplit(14) / 1000
                            Dim rong7 As Decimal = strsplit(15) / 1000
                            Dim dayco7 As Decimal = strsplit(16) / 1000
                            Dim rong8 As Decimal = strsplit(17) / 1000
                            Dim dayco8 As Decimal = strsplit(18) / 1000
                            datadam = "DẦM D"
                            soluongdambetong = "(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & "+" & rong7 & "*" & dayco7 & "+" & rong8 & "*" & dayco8 & ")*" & chieudai & " = " & Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8) * chieudai), 3)
                            tongthetichbetongdam = Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8) * chieudai), 3)


                            strvandaydam = "(" & rong1 & "+" & rong2 & "+" & rong3 & "+" & rong4 & "+" & rong5 & "+" & rong6 & "+" & rong7 & "+" & rong8 & ")*" & chieudai & " = " & Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6 + rong7 + rong8) * chieudai), 3)

                            strvanthanhdam = 2 & "*(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & "+" & rong7 & "*" & dayco7 & "+" & rong8 & "*" & dayco8 & ") = " & Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8)), 3)
                            matvanthanhdam = Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8)), 3) + Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6 + rong7 + rong8) * chieudai), 3)

                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)

                        ElseIf songuyen = 9 Then


                            ' Nine segments, read from fields 3 to 20.
                            Dim rong1 As Decimal = strsplit(3) / 1000
                            Dim dayco1 As Decimal = strsplit(4) / 1000
                            Dim rong2 As Decimal = strsplit(5) / 1000
                            Dim dayco2 As Decimal = strsplit(6) / 1000
                            Dim rong3 As Decimal = strsplit(7) / 1000
                            Dim dayco3 As Decimal = strsplit(8) / 1000
                            Dim rong4 As Decimal = strsplit(9) / 1000
                            Dim dayco4 As Decimal = strsplit(10) / 1000
                            Dim rong5 As Decimal = strsplit(11) / 1000
                            Dim dayco5 As Decimal = strsplit(12) / 1000
                            Dim rong6 As Decimal = strsplit(13) / 1000
                            Dim dayco6 As Decimal = strsplit(14) / 1000
                            Dim rong7 As Decimal = strsplit(15) / 1000
                            Dim dayco7 As Decimal = strsplit(16) / 1000
                            Dim rong8 As Decimal = strsplit(17) / 1000
                            Dim dayco8 As Decimal = strsplit(18) / 1000
                            Dim rong9 As Decimal = strsplit(19) / 1000
                            Dim dayco9 As Decimal = strsplit(20) / 1000
                            datadam = "DẦM D"
                            soluongdambetong = "(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & "+" & rong7 & "*" & dayco7 & "+" & rong8 & "*" & dayco8 & "+" & rong9 & "*" & dayco9 & ")*" & chieudai & " = " & Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8 + rong9 * dayco9) * chieudai), 3)
                            tongthetichbetongdam = Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8 + rong9 * dayco9) * chieudai), 3)


                            strvandaydam = "(" & rong1 & "+" & rong2 & "+" & rong3 & "+" & rong4 & "+" & rong5 & "+" & rong6 & "+" & rong7 & "+" & rong8 & "+" & rong9 & ")*" & chieudai & " = " & Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6 + rong7 + rong8 + rong9) * chieudai), 3)

                            strvanthanhdam = 2 & "*(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & "+" & rong7 & "*" & dayco7 & "+" & rong8 & "*" & dayco8 & "+" & rong9 & "*" & dayco9 & ") = " & Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8 + rong9 * dayco9)), 3)
                            matvanthanhdam = Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8 + rong9 * dayco9)), 3) + Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6 + rong7 + rong8 + rong9) * chieudai), 3)

                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)

                        ElseIf songuyen = 10 Then
                            ' Ten segments, the largest count with a branch; fields 3 to 22 are
                            ' read, so the string needs 23 fields.
                            Dim rong1 As Decimal = strsplit(3) / 1000
                            Dim dayco1 As Decimal = strsplit(4) / 1000
                            Dim rong2 As Decimal = strsplit(5) / 1000
                            Dim dayco2 As Decimal = strsplit(6) / 1000
                            Dim rong3 As Decimal = strsplit(7) / 1000
                            Dim dayco3 As Decimal = strsplit(8) / 1000
                            Dim rong4 As Decimal = strsplit(9) / 1000
                            Dim dayco4 As Decimal = strsplit(10) / 1000
                            Dim rong5 As Decimal = strsplit(11) / 1000
                            Dim dayco5 As Decimal = strsplit(12) / 1000
                            Dim rong6 As Decimal = strsplit(13) / 1000
                            Dim dayco6 As Decimal = strsplit(14) / 1000
                            Dim rong7 As Decimal = strsplit(15) / 1000
                            Dim dayco7 As Decimal = strsplit(16) / 1000
                            Dim rong8 As Decimal = strsplit(17) / 1000
                            Dim dayco8 As Decimal = strsplit(18) / 1000
                            Dim rong9 As Decimal = strsplit(19) / 1000
                            Dim dayco9 As Decimal = strsplit(20) / 1000
                            Dim rong10 As Decimal = strsplit(21) / 1000
                            ' If the string has fewer fields than the count implies, the
                            ' out-of-range reads are passed over and that width or depth stays 0.
                            ' That segment then adds nothing to any sum, though it still shows as
                            ' 0 in the text.
                            Dim dayco10 As Decimal = strsplit(22) / 1000

                            datadam = "DẦM D"
                            ' The ten-term formula text grows with every pair, so this row can be
                            ' very long.
                            soluongdambetong = "(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & "+" & rong7 & "*" & dayco7 & "+" & rong8 & "*" & dayco8 & "+" & rong9 & "*" & dayco9 & "+" & rong10 & "*" & dayco10 & ")*" & chieudai & " = " & Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8 + rong9 * dayco9 + rong10 * dayco10) * chieudai), 3)
                            tongthetichbetongdam = Math.Round(((rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8 + rong9 * dayco9 + rong10 * dayco10) * chieudai), 3)


                            strvandaydam = "(" & rong1 & "+" & rong2 & "+" & rong3 & "+" & rong4 & "+" & rong5 & "+" & rong6 & "+" & rong7 & "+" & rong8 & "+" & rong9 & "+" & rong10 & ")*" & chieudai & " = " & Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6 + rong7 + rong8 + rong9 + rong10) * chieudai), 3)

                            strvanthanhdam = 2 & "*(" & rong1 & "*" & dayco1 & "+" & rong2 & "*" & dayco2 & "+" & rong3 & "*" & dayco3 & "+" & rong4 & "*" & dayco4 & "+" & rong5 & "*" & dayco5 & "+" & rong6 & "*" & dayco6 & "+" & rong7 & "*" & dayco7 & "+" & rong8 & "*" & dayco8 & "+" & rong9 & "*" & dayco9 & "+" & rong10 & "*" & dayco10 & ") = " & Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8 + rong9 * dayco9 + rong10 * dayco10)), 3)
                            ' Same sum of separately rounded side and bottom areas as every other
                            ' branch.
                            matvanthanhdam = Math.Round((2 * (rong1 * dayco1 + rong2 * dayco2 + rong3 * dayco3 + rong4 * dayco4 + rong5 * dayco5 + rong6 * dayco6 + rong7 * dayco7 + rong8 * dayco8 + rong9 * dayco9 + rong10 * dayco10)), 3) + Math.Round(((rong1 + rong2 + rong3 + rong4 + rong5 + rong6 + rong7 + rong8 + rong9 + rong10) * chieudai), 3)

                            strdatraddam = Math.Round(cao, 3) & " = " & Math.Round(cao, 3)
                            dientichtraddam = Math.Round(cao, 3)

                        Else


                        End If

                        ' Reached for every count, including unsupported ones. For the first
                        ' qualifying line, no branch has then assigned the formula variables, so
                        ' their rows are empty strings.
                        Dim dtgiaiphapdambetong As New DataTable
                        ' A single untyped text column; each row is one line of the report,
                        ' whether heading or formula.
                        dtgiaiphapdambetong.Columns.Add("column1")

                        ' Title row, followed by two rows holding a single space as spacers.
                        dtgiaiphapdambetong.Rows.Add("BẢNG TIÊN LƯỢNG DỰ TOÁN DẦM")
                        dtgiaiphapdambetong.Rows.Add(" ")
                        dtgiaiphapdambetong.Rows.Add(" ")
                        ' Heading 1 is followed by the concrete volume formula.
                        dtgiaiphapdambetong.Rows.Add("1. Khối lượng bê tông dầm (đã trừ cột) (m3)")
                        dtgiaiphapdambetong.Rows.Add(soluongdambetong)

                        ' Heading 2 lists bottom and side formwork, each label followed by its
                        ' formula row.
                        dtgiaiphapdambetong.Rows.Add("2. Khối lượng ván khuôn dầm (đã trừ cột) (m2)")
                        dtgiaiphapdambetong.Rows.Add("- Đáy dầm")
                        dtgiaiphapdambetong.Rows.Add(strvandaydam)
                        dtgiaiphapdambetong.Rows.Add("- Thành dầm")
                        dtgiaiphapdambetong.Rows.Add(strvanthanhdam)

                        ' Heading 3 is followed by the text built from field 0.
                        dtgiaiphapdambetong.Rows.Add("3. Sản xuất và lắp dựng cốt thép dầm (kg)")
                        dtgiaiphapdambetong.Rows.Add(strdatraddam)

                        ' Heading 4 reuses the bottom and side formwork strings from heading 2, so
                        ' both sections always show the same values.
                        dtgiaiphapdambetong.Rows.Add("4. Khối lượng trát dầm  (đã trừ cột) (m2)")
                        dtgiaiphapdambetong.Rows.Add("- Đáy dầm")
                        dtgiaiphapdambetong.Rows.Add(strvandaydam)
                        dtgiaiphapdambetong.Rows.Add("- Thành dầm")
                        dtgiaiphapdambetong.Rows.Add(strvanthanhdam)
                        ' Returning here ends the method at the first line that has XData, so
                        ' later selected objects are never read. If the loop finishes without
                        ' reaching this point, the function returns Nothing.
                        Return dtgiaiphapdambetong


                    End If

                End If

            Next
        End Using
    End Function

End Class

' Plans how bars are cut from stock of one maximum length. Four settings are read from a file
' under the application path, one value per line, and the file is read again on every request.
' ReCalculatebar splits over-long bars into whole stock bars plus a remainder. CutbarAnalyze then
' groups the pieces into repeated cutting patterns. CutbarAnalyze calls get_MaxResult and
' get_NumBar, which return their results through the module fields maxString, tmpBar and tmpNum,
' so each field must be read straight after the call that sets it.
Imports Autodesk.AutoCAD.Geometry

Namespace CatThep
    Module CutBarExts
        Public FILE_PATH_CatThep = molFunc.Return_App_Path() & "CatThep\sysCatThep.sxc"
        Public maxString As String
        Public tmpBar As Integer 'Return Order number of bar used
        ''' <summary>
        ''' tmpNum is a Byte, so a parsed count must lie between 0 and 255.
        ''' </summary>
        Public tmpNum As Byte 'Variable just for return value function  
        ''' <summary>
        ''' One candidate combination: Value is the summed length of its pieces, and Note encodes
        ''' them as tokens such as 'Bar0Num2Bar3Num1' (bar index, then piece count).
        ''' </summary>
        Structure SumLength
            Dim Value As Double 'Sumary value of same case 
            Dim Note As String 'Note for jump 
        End Structure
        ''' <summary>
        ''' Lap length is used as a multiple of the diameter divided by 1000, so the default 30 with
        ''' diameter 20 gives 0.6; ReadParams overwrites this value.
        ''' </summary>
        Public lapLength As Double = 30
        ''' <summary>
        ''' Any exception is swallowed, so a missing file, an index past the last line or a
        ''' non-numeric line all give 0.
        ''' </summary>
        Private Function ReadValueFromFile(index As Integer) As Double
            Try
                If IO.File.Exists(FILE_PATH_CatThep) Then
                    Dim lines() As String = IO.File.ReadAllLines(FILE_PATH_CatThep)
                    If index < lines.Length Then
                        Return Convert.ToDouble(lines(index))
                    End If
                End If
            Catch ex As Exception
            End Try
            Return 0
        End Function

        ' Define functions to read specific values
        Public Function maxLength1() As Double
            Return ReadValueFromFile(0)
        End Function
        Public Function devLength1() As Double
            Return ReadValueFromFile(1)
        End Function
        Public Function lapLength1() As Double
            Return ReadValueFromFile(2)
        End Function
        Public Function cutOption1() As Double
            Return ReadValueFromFile(3)
        End Function
        ''' <summary>
        ''' If the file or its third line is missing, the default 30 is replaced by 0 here.
        ''' </summary>
        Sub ReadParams()
            lapLength = lapLength1()
        End Sub
        ''' <summary>
        ''' Each whole stock bar covers maxLength1 minus one lap. Example: maximum 11.7, lap 30,
        ''' diameter 20, length 25: usable length 11.1, numbar = floor(25/11.1) = 2. A new entry of
        ''' Quantity×2 bars at 11.7 is added, and the original bar stays in the list with its length
        ''' set to 25 − 22.2 = 2.8, changed in place.
        ''' </summary>
        Function ReCalculatebar(curBar As List(Of BarDetail)) As List(Of BarDetail)

            Dim outBar As List(Of BarDetail)
            outBar = New List(Of BarDetail)
            For Each bar In curBar
                bar.Length = Math.Round(bar.Length, 3)
                ' A length within 0.01 of the maximum snaps to it, and only bars more than 0.1
                ' over the maximum are split.
                If Maths.Eq(bar.Length, maxLength1, 0.01) Then
                    bar.Length = maxLength1
                End If
                If bar.Length > maxLength1 + 0.1 Then
                    Dim numbar As Integer = CInt(Math.Floor(bar.Length / (maxLength1 - lapLength * bar.Diameter / 1000)))
                    Dim bar1 = New BarDetail With {.No = bar.No, .Diameter = bar.Diameter, .Mark = bar.Mark, .CK = bar.CK}
                    bar1.Quantity = bar.Quantity * numbar
                    bar1.Length = maxLength1
                    outBar.Add(bar1)
                    bar.Length = bar.Length - numbar * (maxLength1 - lapLength * bar.Diameter / 1000)
                End If
                outBar.Add(bar)
            Next
            Return outBar

        End Function

        ''' <summary>
        ''' Bars are taken in list order. While the current bar has pieces left, every combination
        ''' of it with later bars that fits in maxLength1 is built, and the longest is chosen. That
        ''' pattern is repeated as often as the remaining counts allow. Each pattern is output with
        ''' CurrentNum as its 1-based sequence number, Mark as text such as '2*[A]+1*[B]', TotalNum
        ''' as the repeat count and Length as the used length.
        ''' </summary>
        Function CutbarAnalyze(curBar As List(Of BarDetail)) As List(Of BarDetail)
            Dim j, Ai, bi, ui, ti, Ind As Integer
            Dim outbar As New List(Of BarDetail)
            Dim fs(), ms() As Integer
            Dim iArrBar(1000000) As SumLength
            Dim iArrBarMin(1000000) As SumLength
            Dim brCnt As Integer
            For Each barIndex In curBar
                barIndex.Length = Math.Round(barIndex.Length, 3)
                If barIndex.Length > maxLength1 Then
                    barIndex.Length = maxLength1
                End If
                barIndex.TotalNum = barIndex.Quantity
                'Jump many case when get max(Result
                barIndex.CurrentNum = barIndex.Quantity
                barIndex.MinLength = barIndex.Length
                ' MaxNum is the number of pieces per stock bar: maximum 11.7 and length 3.5 give
                ' floor(3.34) = 3, and a piece equal to the stock within 0.01 gives 1.
                barIndex.MaxNum = If(Maths.Eq(maxLength1, barIndex.MinLength, 0.01), 1, Math.Floor(maxLength1 / barIndex.MinLength))
            Next
            j = curBar.Count ' Number bar size
            ReDim fs(j), ms(j)
            Ind = 0
            Ai = 4 : Dim tstr As String
            Do While Ind <= j - 1
                Do While Not curBar(Ind) Is Nothing AndAlso curBar(Ind).CurrentNum > 0
                    brCnt = 0
                    With curBar(Ind)
                        For bi = 1 To Math.Min(.MaxNum, .CurrentNum)
                            brCnt = brCnt + 1
                            iArrBar(brCnt).Value = bi * .Length
                            iArrBarMin(brCnt).Value = bi * .MinLength
                            iArrBar(brCnt).Note = "Bar" & Ind & "Num" & bi
                        Next bi
                        ' Each later bar extends every combination built so far with 1 up to its
                        ' limit of copies, as long as the total stays within maxLength1. The
                        ' unextended entries are kept, so skipping a bar remains possible, and
                        ' every combination contains the current bar.
                        For ui = Ind + 1 To j - 1
                            If Not curBar(ui) Is Nothing AndAlso curBar(ui).CurrentNum > 0 Then
                                ti = 0
                                For ind_cur = 1 To brCnt
                                    For ind_new = 1 To Math.Min(curBar(ui).MaxNum, curBar(ui).CurrentNum)
                                        If iArrBarMin(ind_cur).Value + ind_new * curBar(ui).MinLength <= maxLength1 Then
                                            ti = ti + 1
                                            iArrBar(brCnt + ti).Value = iArrBar(ind_cur).Value + ind_new * curBar(ui).Length
                                            iArrBarMin(brCnt + ti).Value = iArrBarMin(ind_cur).Value + ind_new * curBar(ui).MinLength
                                            iArrBar(brCnt + ti).Note = iArrBar(ind_cur).Note & "Bar" & ui & "Num" & ind_new
                                        End If
                                    Next ind_new
                                Next ind_cur
                                brCnt += ti
                            End If
                        Next ui
                        get_MaxResult(iArrBar, brCnt)
                        For bi = 0 To j - 1
                            fs(bi) = 0
                        Next bi
                        ' maxString is split at each later 'Bar'. For 'Bar0Num2Bar3Num1', the
                        ' match at position 9 gives fs(0)=2, and the remaining 'Bar3Num1' is
                        ' parsed after the loop to give fs(3)=1.
                        bi = 2
                        Do While bi <= maxString.Length
                            tstr = Mid(maxString, bi, 3)
                            If tstr = "Bar" Then
                                Dim tmp = Left(maxString, bi - 1)
                                get_NumBar(tmp)
                                fs(tmpBar) = tmpNum
                                maxString = Right(maxString, maxString.Length - bi + 1)
                                bi = 2
                            Else
                                bi += 1
                            End If
                        Loop
                        get_NumBar(maxString)
                        fs(tmpBar) = tmpNum
                        For bi = 0 To j - 1
                            If fs(bi) <> 0 Then
                                ms(bi) = curBar(bi).CurrentNum \ fs(bi)
                            Else
                                ms(bi) = 0
                            End If
                        Next bi
                    End With
                    ' The repeat count becomes the smallest positive ms: for ms = 3, 0, 5 it
                    ' starts at 5, drops to 3 and ignores the 0.
                    Dim bMax As Long = ms.Max
                    For bi = 0 To j - 1
                        If ms(bi) > 0 AndAlso Not bMax < ms(bi) Then
                            bMax = ms(bi)
                        End If
                    Next bi
                    Dim tmpStr As String = ""
                    Dim tmpDblResult As Double = 0
                    For bi = 0 To j - 1
                        If fs(bi) > 0 Then
                            tmpStr += fs(bi).ToString & "*[" & curBar(bi).Mark & "]" & "+"
                            tmpDblResult += fs(bi) * curBar(bi).Length
                        End If
                    Next bi
                    ' tmpStr always holds a trailing '+' to drop here, because the chosen
                    ' combination contains the current bar.
                    tmpStr = tmpStr.Substring(0, tmpStr.Length - 1)

                    outbar.Add(New BarDetail With {.CurrentNum = Ai - 3, .Mark = tmpStr, .TotalNum = bMax, .Length = tmpDblResult})

                    ' This subtraction is what ends the inner loop, once the current bar's
                    ' CurrentNum reaches 0.
                    For bi = 0 To j - 1
                        If Not curBar(bi) Is Nothing Then
                            curBar(bi).CurrentNum -= bMax * fs(bi)
                        End If
                    Next bi
                    Ai += 1
                Loop
                Ind += 1
            Loop
            Return outbar
        End Function
        Function minValue(valA As Double, valB As Double) As Double
            minValue = valA
            If minValue >= valB Then minValue = valB
        End Function
        ''' <summary>
        ''' Slot 0 is skipped, and with &gt;= a later entry wins a tie on total length.
        ''' </summary>
        Private Sub get_MaxResult(arrBar() As CutBarExts.SumLength, arrCnt As Long)
            Dim maxF = arrBar(1).Value
            maxString = arrBar(1).Note
            For iii As Long = 1 To arrCnt
                If arrBar(iii).Value >= maxF Then
                    maxF = arrBar(iii).Value
                    maxString = arrBar(iii).Note
                End If
            Next
        End Sub
        ''' <summary>
        ''' For 'Bar12Num3', the index is read from position 4 up to 'Num' (12) and the count from
        ''' after it (3). Both stay 0 when there is no 'Num'.
        ''' </summary>
        Private Sub get_NumBar(strGet As String)
            Dim ik As Integer
            tmpNum = 0 : tmpBar = 0
            For ik = 1 To Len(strGet)
                If Mid(strGet, ik, 3) = "Num" Then
                    tmpBar = Val(Mid(strGet, 4, ik - 4))
                    tmpNum = Val(Mid(strGet, ik + 3))
                    Exit For
                End If
            Next
        End Sub
        Private Function maxArray(arrFac() As Integer) As Integer
            Dim ii As Integer
            maxArray = 0
            For ii = LBound(arrFac) To UBound(arrFac)
                If maxArray <= arrFac(ii) Then maxArray = arrFac(ii)
            Next
        End Function
        ''' <summary>
        ''' Gives spreadsheet-style letters: 1 is A and 26 is Z. For 28 the loop adds B (27 Mod 26 =
        ''' 1) and sets intNum to 1, which then adds A in front, giving AB.
        ''' </summary>
        Private Function Num2Char(intNum As Integer) As String
            Num2Char = ""
            Do While intNum > 26
                Num2Char = Chr(65 + ((intNum - 1) Mod 26)) & Num2Char
                intNum = (intNum - 1) \ 26
            Loop
            Num2Char = Chr(64 + intNum) & Num2Char
        End Function
    End Module
End Namespace

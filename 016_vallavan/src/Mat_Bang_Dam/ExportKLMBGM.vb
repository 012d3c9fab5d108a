' Builds a text label and a numeric total from a GiangMong's GetBT, L and GetBP values.
Namespace Mat_Bang_Dam
Partial Module ExportKLMBGM
    Public Function GetBTLBP(wpf As GiangMong, Optional lenprec As String = "0.00", Optional prefix As String = "(", Optional suffix As String = ")") As String
        ' GetBT and GetBP appear only above 0.001; for example, GetBT 0.5, L 3 and GetBP 0 give
        ' "(0.50+3.00)".
        Return prefix & If(wpf.GetBT > 0.001, wpf.GetBT.ToString(lenprec) & "+", "") & wpf.L.ToString(lenprec) & If(wpf.GetBP > 0.001, "+" & wpf.GetBP.ToString(lenprec), "") & suffix
    End Function
    Public Function GetBTLBPValue(wpf As GiangMong, Optional lenprec As String = "0.00", Optional prefix As String = "(", Optional suffix As String = ")") As Double
        ' Adds all three values, including ones the label drops for being at or below 0.001.
        Return (wpf.GetBT + wpf.L + wpf.GetBP)
    End Function


End Module
End Namespace

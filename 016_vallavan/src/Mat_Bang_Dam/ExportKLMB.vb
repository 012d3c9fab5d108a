' Formats a MongBang's GetBT, L and GetBP values either as a bracketed sum text or as their
' numeric total.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Mat_Bang_Dam
Partial Module ExportKLMB
    Function GetBTLBP(wpf As MongBang, Optional lenprec As String = "0.00", Optional prefix As String = "(", Optional suffix As String = ")") As String
        ' Terms of 0.001 or less are dropped, so GetBT 0, L 2.5, GetBP 0.3 gives "(2.50+0.30)".
        Return prefix & If(wpf.GetBT > 0.001, wpf.GetBT.ToString(lenprec) & "+", "") & wpf.L.ToString(lenprec) & If(wpf.GetBP > 0.001, "+" & wpf.GetBP.ToString(lenprec), "") & suffix
    End Function
    Function GetBTLBPValue(wpf As MongBang, Optional lenprec As String = "0.00", Optional prefix As String = "(", Optional suffix As String = ")") As Double
        ' Adds all three terms with no threshold.
        Return wpf.GetBT + wpf.L + wpf.GetBP
    End Function
End Module

End Namespace

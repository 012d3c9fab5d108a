' Converts between BarDetail records and CutSteelResultReporter.Plank objects, multiplying length
' by 1000 toward a plank and by 0.001 back. toBar builds its text from the plank's cuts.
Imports vallavan.CatThep

Public Module BarDetailsvsPlankExts
    <Runtime.CompilerServices.Extension>
    Function ToPlank(bar As BarDetail) As CutSteelResultReporter.Plank
        ' A bar length of 12 becomes a plank length of 12000.
        Dim plank = New CutSteelResultReporter.Plank(bar.Length * 1000, bar.Diameter)
        plank.Name = bar.Mark
        plank.count = bar.TotalNum
        Return plank
    End Function
    <Runtime.CompilerServices.Extension>
    Public Function cutinfor(bar As CutSteelResultReporter.Plank) As BarDetail
        Dim bd As BarDetail
        Return bd
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function toBar(bar As CutSteelResultReporter.Plank) As BarDetail
        Dim bd As New BarDetail

        ' LK and W cuts are skipped, so cuts (2, A) and (3, B) give "2*[A]+3*[B]".
        bd.Mark = String.Join("+", bar.Cuts.Where(Function(x) x.PlankType <> CutSteelResultReporter.PlankType.LK AndAlso Not x.PlankType = CutSteelResultReporter.PlankType.W).Select(Function(x) x.count.ToString & "*[" & x.Name & "]"))
        bd.cutinfor = String.Join("+", bar.Cuts.Where(Function(x) x.PlankType <> CutSteelResultReporter.PlankType.LK AndAlso Not x.PlankType = CutSteelResultReporter.PlankType.W).Select(Function(x) x.CutInfor))
        bd.CK = bar.Name
        bd.Diameter = bar.diameter
        bd.Length = bar.plankLength * 0.001
        bd.Quantity = bar.count
        bd.TotalNum = bar.count
        bd.Cuts = bar.Cuts
        ' Only LK cut lengths are summed, as Double, so LK lengths 500 and 300 give 0.8.
        bd.MinLength = bar.Cuts.Where(Function(x) x.PlankType = CutSteelResultReporter.PlankType.LK).Sum(Function(x) 1.0 * x.plankLength) * 0.001
        Return bd
    End Function
End Module

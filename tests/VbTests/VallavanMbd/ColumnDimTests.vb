Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

' The column plan's dimension chains (cmdDimcotExts.SplitDimensionBotRight): one dimension per gap
' along the axis; a gap shorter than 1.8 text heights gets its text below the line, but never two
' in a row, so neighbouring short labels do not overlap.
<Collection("vallavan")>
Public Class ColumnDimTests
    Inherits DrawingTests

    <Fact>
    Public Sub Short_gaps_get_their_text_below_the_line_one_in_two()
        Dim pts = {0, 1000, 1200, 1400, 1600, 3000}.Select(Function(x) New Point3d(x, 0, 0)).ToList()
        Dim dims = cmdDimcotExts.SplitDimensionBotRight(pts, New Line(New Point3d(-500, 0, 0), New Point3d(3500, 0, 0)), pts, 250).
            Cast(Of RotatedDimension)().ToList()
        Assert.Equal({1000.0, 200, 200, 200, 1400}, dims.Select(Function(d) Math.Round(d.Measurement)).ToArray())
        Assert.Equal({False, True, False, True, False}, dims.Select(Function(d) d.Dimtad = 4).ToArray())
    End Sub

End Class

Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' Area qty of the vallavan plug-in: the steel summary of bar-mark blocks (THT_SXCAD), run on the
' AutoCAD stand-in's drawing with the prompts answered from Host's answer list.
<Collection("vallavan")>
Public Class SteelSummaryTests
    Inherits DrawingTests

    ' A bar mark "TH.n" carries its diameter DK and weight TL as attributes, as the schedule rows do.
    Private Shared Sub Marks(ParamArray inserts As String())
        Using tr = Db().TransactionManager.StartTransaction()
            Dim bt = CType(tr.GetObject(Db().BlockTableId, OpenMode.ForRead), BlockTable)
            For Each b In {"TH.2", "TH.5"}.Where(Function(n) Not bt.Has(n)).ToList()
                Draw("block " & b, "attdef DK 0,0 25 0", "attdef TL 100,0 25 0", "endblock")
            Next
        End Using
        Draw(inserts)
    End Sub

    ' THT_SXCAD sums the weights of the selected marks by diameter, in ascending order; a mark
    ' standing on another (within a fifth of its text height) is counted once.
    <Fact>
    Public Sub THT_sums_the_marks_weights_by_diameter()
        Marks("insert TH.2 0,0 DK=16 TL=10.5", "insert TH.5 1000,0 DK=16 TL=4.5", "insert TH.2 2000,0 DK=10 TL=3",
              "insert TH.2 2003,1 DK=10 TL=3")
        Dim said As New List(Of String)
        Ui.Answer("OK", said)
        Host.AddAnswers({"all", "0,-5000"})
        Call New clsThongKe().TongHopThep()

        Dim texts = Ents(Of DBText)().Where(Function(t) t.Position.Y <= -4000).ToList()
        Dim dia = texts.Where(Function(t) t.TextString.StartsWith("%%c")).OrderBy(Function(t) t.Position.X).ToList()
        Assert.Equal({"%%c10", "%%c16"}, dia.Select(Function(t) t.TextString))
        Dim weights = dia.Select(Function(d) texts.Single(Function(t) t.Position.X = d.Position.X AndAlso t.Position.Y = d.Position.Y - 100).TextString)
        Assert.Equal({"3", "15.0"}, weights)
        Assert.Equal({"Có 1 Block thống kê bị trùng và đã được loại ra khỏi kết quả!"}, said)
    End Sub
End Class

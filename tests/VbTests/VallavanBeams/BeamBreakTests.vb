Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' The commands that cut up a drawn beam (CHIADAM_VALLAVAN, BreakBeamMirror_1) and
' renumber its sections (doitenmatcat_1), on a beam VDAM_VALLAVAN drew.
Partial Public Class BeamsTests

    ' Runs Job on the drawing holding a drawn two-span beam; Job gets the drawn entities
    ' and returns what the command added.
    Private Shared Function OnDrawnBeam(Job As Action(Of List(Of Entity))) As List(Of Entity)
        Dim drawn = DrawBeam()
        Dim before = Host.SpaceEntities(Db()).Count()
        Job(drawn)
        Return Host.SpaceEntities(Db()).Skip(before).ToList()
    End Function

    ' VDAM_VALLAVAN: the window confirmed without a picked beam draws nothing and says so.
    <Fact>
    Public Sub Beam_drawing_needs_a_picked_beam()
        Dim file = CbdProject()
        Dim said As New List(Of String)
        Ui.ChooseFile(file)
        Ui.OnShown(Of frmMain1)(Sub(f)
                                    ID_Array = New ArrayList
                                    Ui.Answer("OK", said)
                                    f.DialogResult = Windows.Forms.DialogResult.OK
                                End Sub)
        Dim before = Host.SpaceEntities(Db()).Count()
        Call New myCommand().rcb_draw()
        Assert.Equal("Chưa Chọn dầm", Assert.Single(said))
        Assert.Equal(before, Host.SpaceEntities(Db()).Count())
    End Sub

    ' A window around the beam's elevation: its axis lines (the top ones; the section below has its
    ' own), whose length follows the drawing scale.
    Private Shared Function Window(drawn As List(Of Entity)) As String()
        Dim axes = drawn.OfType(Of Line)().Where(Function(l) l.Layer = LA_TRUC()).ToList()
        Dim top = axes.Max(Function(l) Math.Max(l.StartPoint.Y, l.EndPoint.Y))
        axes = axes.Where(Function(l) Math.Max(l.StartPoint.Y, l.EndPoint.Y) = top).ToList()
        Dim low = axes.Min(Function(l) Math.Min(l.StartPoint.Y, l.EndPoint.Y))
        Return {(axes.Min(Function(l) l.StartPoint.X) - 1000) & "," & (low - 1), (axes.Max(Function(l) l.StartPoint.X) + 1000) & "," & (top + 1)}
    End Function

    ' CHIADAM_VALLAVAN at the middle axis: a copy of the left span (cut right of axis 2) at the
    ' picked point, and one of the right span a row lower.
    <Fact>
    Public Sub Beam_is_broken_at_the_middle_axis()
        Dim axes As New List(Of String)
        Dim added = OnDrawnBeam(
            Sub(drawn)
                Ui.OnShown(Of frmBreak_Beam)(Sub(f)
                                                 axes.AddRange(f.lstAxisList.Items.Cast(Of String))
                                                 f.lstAxisList.SetItemChecked(0, True)
                                                 Host.AddAnswers({"0,-30000"})
                                                 f.butOK.PerformClick()
                                             End Sub)
                Host.AddAnswers(Window(drawn))
                Call New myCommand().Break_Beam()
            End Sub)
        Assert.Equal(1, axes.Count)
        Assert.StartsWith("Trục: 2", axes(0))
        Assert.True(added.All(Function(e) e.GeometricExtents.MaxPoint.Y < -5000))
        CutRightOfAxis2(added.Where(Function(e) e.GeometricExtents.MinPoint.Y > -32000).ToList())
    End Sub

    ' BreakBeamMirror_1: the beam is copied to the picked point and cut at its middle axis.
    <Fact>
    Public Sub Beam_is_copied_and_cut_for_a_mirror()
        Dim added = OnDrawnBeam(
            Sub(drawn)
                Host.AddAnswers(Window(drawn).Concat({"0,-30000"}))
                Call New myCommand().Break_Neam_Mirror()
            End Sub)
        Assert.True(added.All(Function(e) e.GeometricExtents.MaxPoint.Y < -5000))
        CutRightOfAxis2(added)
    End Sub

    ' BreakBeamMirror_1 cancelled at the insertion point: nothing is copied or cut.
    <Fact>
    Public Sub Beam_mirror_cancelled_at_the_insertion_point_adds_nothing()
        Dim added = OnDrawnBeam(
            Sub(drawn)
                Host.AddAnswers(Window(drawn).Concat({"esc"}))
                Call New myCommand().Break_Neam_Mirror()
            End Sub)
        Assert.Empty(added)
    End Sub

    ' The copy (axis 1 at X 0) is cut right of axis 2 (3900): its bars, exploded into lines, end at the
    ' break line, the break length (6 x the drawing scale) past the support face (4010), beside which
    ' the labels read the bars as drawn: 3Ø20 mark 1 (bottom) and 2Ø18 mark 2 (top).
    Private Shared Sub CutRightOfAxis2(copy As List(Of Entity))
        Dim cut = 4010 + SYS_Break_At_Lenght
        Dim bars = copy.OfType(Of Line)().Where(Function(l) l.Layer = LA_TC()).ToList()
        Assert.Equal(2, bars.Count)
        Assert.All(bars, Sub(l) Assert.Equal(cut, Math.Max(l.StartPoint.X, l.EndPoint.X), 3))
        Dim labels = copy.OfType(Of DBText)().Where(Function(t) t.Position.X > cut AndAlso (t.TextString.Contains("%%c") OrElse IsNumeric(t.TextString)))
        Assert.Equal({"1", "2", "2%%c18", "3%%c20"}, labels.Select(Function(t) t.TextString).OrderBy(Function(t) t))
    End Sub

    ' doitenmatcat_1 over the whole drawing: the beam's section marks ("1" at each cut) and the title
    ' of its section ("%%uMC 1-1") are renumbered from the typed number.
    <Fact>
    Public Sub Section_marks_are_renumbered()
        Dim after As New List(Of String)
        OnDrawnBeam(
            Sub(drawn)
                Dim marks = drawn.OfType(Of DBText)().Where(Function(t) t.Layer = LA_TEXT_MC()).ToList()
                Dim ext = drawn.Select(Function(e) e.GeometricExtents)
                Host.AddAnswers({(ext.Min(Function(x) x.MinPoint.X) - 1) & "," & (ext.Min(Function(x) x.MinPoint.Y) - 1),
                                 (ext.Max(Function(x) x.MaxPoint.X) + 1) & "," & (ext.Max(Function(x) x.MaxPoint.Y) + 1), "7"})
                Call New myCommand().Doi_Ten_Mat_Cat()
                after.AddRange(marks.Select(Function(t) CType(t.ObjectId.GetObject(OpenMode.ForRead), DBText).TextString))
            End Sub)
        Assert.Equal({"%%uMC 7-7", "7", "7", "7", "7"}, after.OrderBy(Function(t) t))
    End Sub

    ' doitenmatcat_1 on a window with nothing in it (AutoCAD gives no selection set) says so and asks for no number.
    <Fact>
    Public Sub Section_renumbering_of_an_empty_window_says_nothing_is_selected()
        Host.AddAnswers({"5000,5000", "6000,6000", "7"})
        Assert.Contains("[alert] Không có đối tượng nào được chọn!", Output(Sub() Call New myCommand().Doi_Ten_Mat_Cat()))
        Assert.Equal(1, Host.AnswersLeft)
    End Sub
End Class

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn

' BTK_VALLAVAN (Thong_ke_thep): the steel schedule's table block is placed where the user picks.
<Collection("vallavan")>
Public Class ScheduleTests
    Inherits DrawingTests

    <Fact>
    Public Sub BTK_places_the_schedule_block_at_the_picked_point()
        Host.AddAnswers({"100,200"})
        Call New vallavan.Thong_ke_thep().CHENBANGTHONGKE()
        Dim br = Ents(Of BlockReference)().Single()
        Assert.Equal("BANG_THONG_KE_THEP_MAU", br.Name)
        Assert.Equal(New Point3d(100, 200, 0), br.Position)
    End Sub

End Class

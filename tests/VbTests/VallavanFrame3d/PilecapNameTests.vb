Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports AcStandIn
Imports vallavan

' The pile caps that the frame's foundation export draws are gathered again by the pile-cap list's
' "Xuất chi tiết từ bản vẽ" (TongHopMongCoc), which selects and reads them by their xdata name.
<Collection("vallavan")>
Public Class PilecapNameTests
    Inherits DrawingTests

    <Fact>
    Public Sub Pile_caps_drawn_by_the_frame_export_are_gathered_by_the_pile_cap_list()
        Dim fd As New KHUNG_BTCT_3D.PilecapDesignData With {.Lx = 2400, .Ly = 1200, .H = 900}
        fd.Piles.Add(New KHUNG_BTCT_3D.PilePosition(-600, 0))
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            For Each x In {5000, 9000}
                KHUNG_BTCT_3D.ExportFoundationsModule.DrawOnePilecapWithXData("M1", fd, New Point3d(x, 5000, 0), 100, ObjectId.Null, tr, ms)
            Next
            tr.Commit()
        End Using
        Host.AddAnswers({"all"})
        Dim cap = Assert.Single(Ve3DMongCocExts.TongHopMongCoc())
        Assert.Equal(2, cap.Count)
        Assert.Equal({2400D, 1200D}, {cap.Lx, cap.Ly})
    End Sub
End Class

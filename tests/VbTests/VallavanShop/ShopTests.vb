Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan.Tao_Thep

' The rebar library of the vallavan plug-in (area shop: Tao_Thep), run on the AutoCAD stand-in's
' drawing: bars are tagged with xdata and their blocks read through attributes.
<Collection("vallavan")>
Public Class ShopTests

    Public Sub New()
        Host.TakeQueued()
    End Sub

    Private Shared Function Db() As Database
        Return Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    End Function

    ' A bar's xdata keeps each value at its index: Nothing is written as "", so the values after it
    ' stay where the readers (Nth) look for them.
    <Fact>
    Public Sub AddXdata_keeps_value_positions_when_a_value_is_Nothing()
        Host.AddDrawingLine(Db(), "line 0,0 1000,0")
        Dim ln = Host.SpaceEntities(Db()).OfType(Of Line)().Last()
        Dim id = ln.ObjectId
        ln.AddXdata("sxCAD.SHOPTEST", "TH.2", Nothing, 5, 2.5)
        Assert.Equal("TH.2", Xdatas.Nth(id, 1, "sxCAD.SHOPTEST"))
        Assert.Equal("", Xdatas.Nth(id, 2, "sxCAD.SHOPTEST"))
        Assert.Equal(5, CInt(Xdatas.Nth(id, 3, "sxCAD.SHOPTEST")))
        Assert.Equal(2.5, CDbl(Xdatas.Nth(id, 4, "sxCAD.SHOPTEST")))
        Assert.Null(Xdatas.Nth(id, 5, "sxCAD.SHOPTEST"))
    End Sub

    ' CTT1_SXCAD: the cutting settings typed in the dialog are saved to CatThep\sysCatThep.sxc and shown
    ' again the next time it opens; only "Tận dụng đoạn thừa" (use the offcuts) is saved as plan 2.
    <Fact>
    Public Sub CatThepFrm_saves_the_cutting_settings_and_reads_them_back()
        Using f As New vallavan.CatThepFrm
            f.Lmax.Text = "12"
            f.tyleL.Text = "0.3"
            f.NoiChong.Text = "40"
            f.PhuongAnCatThep.SelectedItem = "Tận dụng đoạn thừa"
            f.Save_Data_text_CatThep()
            Assert.Equal({"12", "0.3", "40", "2"}, File.ReadAllLines(vallavan.CatThep.CutBarExts.FILE_PATH_CatThep))
            f.PhuongAnCatThep.Text = "tận dụng"
            f.Save_Data_text_CatThep()
        End Using
        Using f As New vallavan.CatThepFrm
            f.Open_Data_text_CatThep()
            Assert.Equal("12", f.Lmax.Text)
            Assert.Equal("40", f.NoiChong.Text)
            Assert.Equal("Không tận dụng đoạn thừa", f.PhuongAnCatThep.SelectedItem)
        End Using
    End Sub

    ' CTT1_SXCAD: when the settings file cannot be written (its folder is missing), Đồng ý says so.
    <Fact>
    Public Sub CatThepFrm_reports_settings_it_cannot_save()
        Dim kept = vallavan.CatThep.CutBarExts.FILE_PATH_CatThep
        vallavan.CatThep.CutBarExts.FILE_PATH_CatThep = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), "sysCatThep.sxc")
        Dim said As New List(Of String)
        Try
            Using f As New vallavan.CatThepFrm
                Ui.Answer("OK", said)
                f.Save_Data_text_CatThep()
            End Using
        Finally
            vallavan.CatThep.CutBarExts.FILE_PATH_CatThep = kept
        End Try
        Assert.Single(said)
    End Sub
End Class

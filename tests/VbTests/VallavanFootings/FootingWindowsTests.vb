Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn
Imports vallavan

' Area footings of the vallavan plug-in, the jobs run from their windows: each window is shown by its
' command and filled and clicked as a user does, the prompts answered from Host's answer list.
<Collection("vallavan")>
Public Class FootingWindowsTests
    Inherits DrawingTests

    Private Shared Function Ctl(f As Windows.Forms.Form, name As String) As Windows.Forms.Control
        Return f.Controls.Find(name, True).Single()
    End Function

    Private Shared Sub Fill(f As Windows.Forms.Form, ParamArray pairs As String())
        For i = 0 To pairs.Length - 1 Step 2
            Ctl(f, pairs(i)).Text = pairs(i + 1)
        Next
    End Sub

    Private Shared Sub FillFooting(f As Windows.Forms.Form, cx As String)
        Fill(f, "txtName_md", "MD7", "txt_Xmong", "2000", "txt_Ymong", "1800", "txt_Xcot", "400", "txt_Ycot", "300",
             "txt_SL_Thep_Cx", cx, "txt_SL_Thep_Cy", "2")
        CType(Ctl(f, "rdo_Dung_Tam"), Windows.Forms.RadioButton).Checked = True
    End Sub

    ' VMD_SXCAD: the isolated footing window draws the footing's plan (its outline on layer LA.BT,
    ' tagged with its data) and its column at the picked point.
    <Fact>
    Public Sub VMD_draws_the_footing_outline_at_the_picked_point()
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                FillFooting(f, "4")
                Host.AddAnswers({"10000,5000"})
                CType(Ctl(f, "btn_vemong"), Windows.Forms.Button).PerformClick()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()

        Dim outline = Ents(Of Polyline)().Single(Function(p) p.Layer = LA_BT() AndAlso p.GetXDataForApplication("MIVELIA.HK3.TTH") IsNot Nothing)
        Dim ext = outline.GeometricExtents
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(9000, 4100, 0), ext.MinPoint)
        Assert.Equal(New Autodesk.AutoCAD.Geometry.Point3d(11000, 5900, 0), ext.MaxPoint)
        Assert.Contains(Ents(Of DBText)(), Function(t) t.TextString = "MD7")
    End Sub

    ' The column's bars along a side come in pairs: an odd count (5; the box itself turns 2 or 3
    ' into 4) is refused with a message and nothing is drawn.
    <Fact>
    Public Sub VMD_refuses_an_odd_column_bar_count()
        Dim said As New List(Of String)
        Ui.OnShown(Of MongDonNew)(
            Sub(f)
                FillFooting(f, "5")
                Ui.Answer("OK", said)
                CType(Ctl(f, "btn_vemong"), Windows.Forms.Button).PerformClick()
                f.Close()
            End Sub)
        Call New MongDonNew().Ve_Mong_Don()

        Assert.Equal({"Số lượng thép Cx phải là số chẵn !"}, said)
        Assert.Empty(Ents(Of Entity)())
    End Sub
End Class

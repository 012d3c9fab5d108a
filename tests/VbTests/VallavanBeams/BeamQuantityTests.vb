Imports vallavan
Imports vallavan.Shop_Thep_Dam

' The beams of the vallavan plug-in: the beams' quantity window (frmKLDamShop), which the beam
' quantity palette (KLDamWPF, a WPF window that does not run under Mono) fills with the picked
' beams through Lay_khoi_luong_MB, as its button does.
<Collection("vallavan")>
Public Class BeamQuantityTests

    Private Shared Function Row(grid As Windows.Forms.DataGridView, code As String) As String()
        Dim r = grid.Rows.Cast(Of Windows.Forms.DataGridViewRow)().Single(Function(x) CStr(x.Cells(1).Value) = code)
        Return {CStr(r.Cells(4).Value)}
    End Function

    ' Two beams D1 of two spans: the taller span (500) takes both end allowances of 200 in its
    ' formwork length, the lower one (400) only its outer one; formwork is both sides below the slab
    ' plus the bottom, concrete the section below the slab.
    <Fact>
    Public Sub Beam_quantities_give_the_taller_span_both_allowances()
        Dim dam As New DamBT()
        dam.Nhips.Add(New NhipInfor With {.TenDam = "D1", .SL = 2, .L = 5000, .B = 200, .H = 500, .HS = 100, .G1 = 200, .G2 = 200})
        dam.Nhips.Add(New NhipInfor With {.TenDam = "D1", .SL = 2, .L = 4000, .B = 200, .H = 400, .HS = 100, .G1 = 200, .G2 = 200})
        Using f As New frmKLDamShop()
            f.Lay_khoi_luong_MB(New List(Of DamBT) From {dam}, Nothing)
            Dim grid = f.Controls.Find("Data123", True).Cast(Of Windows.Forms.DataGridView)().Single()
            ' 2 x (5400 x 2 x 400 + 5000 x 200 + 4200 x 2 x 300 + 4000 x 200) mm2, and
            ' 2 x (5400 x 400 + 4200 x 300) x 200 mm3.
            Assert.Equal({"17.28"}, Row(grid, "DM.065"))
            Assert.Equal({"1.37"}, Row(grid, "DM.066"))
        End Using
    End Sub
End Class

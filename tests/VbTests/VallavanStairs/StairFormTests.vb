Imports AcStandIn
Imports vallavan

' VCT_VALLAVAN's form: "Lấy kích thước từ autoCAD" picks the sizes of the checked type, and a version
' saved to a .sxc file opens back into the boxes. The forms are shown (Load) before their jobs, as the
' command shows them.
<Collection("vallavan")>
Public Class StairFormTests
    Inherits DrawingTests

    ' Type 3 has a middle flight, so it takes the thirteen picks that give H3 too.
    <Fact>
    Public Sub Laykichthuoc_fills_the_sizes_of_the_checked_type()
        Using f As New main_thang
            f.Show()
            f.thang_loai3.Checked = True
            Host.AddAnswers({"0,0", "0,1000", "0,3700", "0,4900", "1200,4900", "2700,4900", "4200,4900", "0,6000", "0,3300", "0,0", "0,1500", "0,2400", "0,3600"})
            Ui.Click(f.Laykichthuoc)
            Assert.Equal({"1000", "2700", "1200", "1200", "1500", "1500", "2700", "1500", "900", "1200"},
                         {f.Thang_L1, f.Thang_L2, f.Thang_L3, f.Thang_B1, f.Thang_B2, f.Thang_B3, f.Thang_L22, f.Thang_H1, f.Thang_H2, f.Thang_H3}.Select(Function(t) t.Text).ToArray())
        End Using
    End Sub

    ' What Add writes (SaveSettingAsVersion under the form's KYHIEU), Open lists and a pick restores.
    <Fact>
    Public Sub Saved_version_opens_back()
        Dim file = Path.Combine(Path.GetTempPath(), "vct_" & Guid.NewGuid().ToString("N") & ".sxc")
        IO.File.WriteAllText(file, "")
        Using f As New main_thang
            f.Show()
            f.Thang_L1.Text = "1111"
            f.Ziczac2.Checked = True
            Assert.Equal("OK|2", SaveSettingAsVersion(f, file, f.KYHIEU, "TB1"))
        End Using
        Using g As New main_thang
            g.Show()
            g.Thang_L1.Text = "5"
            g.thang_loai1.Checked = True
            g.LoadDataToListView(file)
            g.lvVersion.Items(0).Selected = True
            Assert.Equal("1111", g.Thang_L1.Text)
            Assert.True(g.Ziczac2.Checked)
        End Using
        IO.File.Delete(file)
    End Sub
End Class

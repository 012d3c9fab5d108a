Imports System.Windows.Forms
Imports WindowsApplication1

Namespace P001
    ''' <summary>
    ''' Form1's four tabs, driven through the default instance that MDL reads, as the program shows it.
    ''' </summary>
    Public Class Form1Tests
        Implements IDisposable

        Private ReadOnly f As Form1

        Public Sub New()
            WindowsApplication1.My.MyProject.Forms.Form1 = Nothing
            f = WindowsApplication1.My.MyProject.Forms.Form1
            f.Show()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            WindowsApplication1.My.MyProject.Forms.Form1 = Nothing
        End Sub

        <Fact>
        Public Sub MaterialCombos_SetStrengths()
            f.cboCapDoBen.SelectedItem = "B20"
            f.cboNhomThep.SelectedItem = "A-IV"
            Assert.Equal("- Cường độ chịu nén bê tông là: 11.5 MPa", f.lbl2.Text)
            Assert.Equal(11.5D, CDec(f.dataMAT_info.Item(2, 0).Value))
            Assert.Equal(510D, CDec(f.dataMAT_info.Item(2, 3).Value))
            Assert.Equal(400D, CDec(f.dataMAT_info.Item(2, 4).Value))
        End Sub

        Private Sub TypeBeam(b As String, ld As String)
            f.TabControl1.SelectedTab = f.TabPage1
            f.txtBEAM_B.Text = b : f.txtBEAM_H.Text = "400" : f.txtBEAM_Ld.Text = ld : f.txtBEAM_Ls.Text = "3600"
            f.txtBEAM_Hs.Text = "100" : f.txtBEAM_qs.Text = "0.1" : f.txtBEAM_qt.Text = "0" : f.txtBEAM_k.Text = "1"
            f.txtBEAM_a.Text = "35" : f.txtBeam_Ac.Text = "35"
        End Sub

        <Fact>
        Public Sub Tab1_PinnedBeam_ComputesLoadMomentAndSteel()
            TypeBeam("220", "4500")
            f.btn_Tinh.PerformClick()
            ' q = (400·220 + 3380·100)·2.75/10^6 + 0.1·3.6 = 1.5315; M = qL²/8; Q = qL/2.
            Assert.Equal("1.532", f.txtBEAM_q_tong.Text)
            Assert.Equal("3.877", f.txtBEAM_Mmax.Text)
            Assert.Equal("3.446", f.txtBEAM_Q.Text)
            Assert.Equal("3.06", f.txtBEAM_As.Text)
            Assert.Equal("0", f.txtBEAM_Asc.Text)
            Assert.Equal("- Hàm lượng thép là: 0.38 %", f.lbl6.Text)
        End Sub

        <Fact>
        Public Sub Tab1_SupportTypeSetsMomentAndPicture()
            TypeBeam("220", "4500")
            f.cboBeamType.SelectedItem = "Dầm console"
            f.txtBEAM_k.Text = "2"
            f.btn_Tinh.PerformClick()
            ' Cantilever: M = qL²/2 times k, Q = qL without k.
            Assert.Equal("31.013", f.txtBEAM_Mmax.Text)
            Assert.Equal("6.892", f.txtBEAM_Q.Text)
            Assert.True(f.pic_1_ngam.Visible)
            Assert.False(f.pic_2_goi.Visible)
        End Sub

        <Fact>
        Public Sub Tab1_LettersReadAsZero()
            TypeBeam("220", "abc")
            f.btn_Tinh.PerformClick()
            Assert.Equal("0", f.txtBEAM_Mmax.Text)
            Assert.Equal("0", f.txtBEAM_As.Text)
        End Sub

        <Fact>
        Public Sub Tab2_LargeMoment_NeedsCompressionSteel()
            f.TabControl1.SelectedTab = f.TabPage2
            f.txtBeam2_B.Text = "220" : f.txtBeam2_H.Text = "400" : f.txtBeam2_Ao.Text = "35"
            f.txtBeam2_Aoc.Text = "35" : f.txtBeam2_M.Text = "45"
            f.chkTinhCotKep.Checked = False
            f.Button2.PerformClick()
            Assert.Equal("41.05", f.txtBeam2_As.Text)
            Assert.Equal("23.09", f.txtBeam2_Asc.Text)
            ' A limit below αR·(1 - αR/2) = 0.405 takes its place.
            f.chkTinhCotKep.Checked = True
            f.txtAh.Text = "0.35"
            f.Button2.PerformClick()
            Assert.Equal("39.44", f.txtBeam2_As.Text)
            Assert.Equal("25.01", f.txtBeam2_Asc.Text)
        End Sub

        <Fact>
        Public Sub Tab3_BeamSize_FromSpanAndEquivalentWidth()
            f.TabControl1.SelectedTab = f.TabPage3
            f.txt_Hdb.Text = "400" : f.txt_Bd.Text = "200" : f.txt_Hd.Text = "500" : f.txt_Ldam.Text = "6000"
            Assert.Equal("600", f.txt_L11.Text)
            Assert.Equal("400", f.txt_L22.Text)
            Assert.Equal("150", f.txt_B11.Text)
            Assert.Equal("250", f.txt_B22.Text)
            Assert.Equal("391", f.txt_Bdb.Text)
            f.cob_Loai_Dam.SelectedIndex = 1
            Assert.Equal("300", f.txt_L22.Text)
        End Sub

        <Fact>
        Public Sub Tab3_ButtonKeepsTypedRatios_EmptyHeightGivesNoWidth()
            f.TabControl1.SelectedTab = f.TabPage3
            f.txt_Hdb.Text = "400" : f.txt_Hd.Text = "500" : f.txt_Ldam.Text = "6000"
            f.txt_L1.Text = "12"
            f.btn_Tinh_BH_Dam.PerformClick()
            Assert.Equal("500", f.txt_L11.Text)
            f.txt_Hdb.Text = ""
            Assert.Equal("0", f.txt_Bdb.Text)
        End Sub

        <Fact>
        Public Sub Tab4_ColumnSize_FromLoadAreaAndGrade()
            f.TabControl1.SelectedTab = f.TabPage4
            f.txt_B_cot.Text = "20"
            f.txt_tai_trongTB.Text = "10" : f.txt_Dien_Chiu_Tai_Cot.Text = "20" : f.txt_An_toan_BT.Text = "1.2"
            f.cob_cap_do_ben_bt.SelectedItem = "B25"
            Assert.Equal("14.5", f.txt_Nen_BT.Text)
            Assert.Equal("240", f.txt_Tong_tai_trong.Text)
            Assert.Equal("166", f.txt_Dien_tich_cot.Text)
            Assert.Equal("8", f.txt_H_cot.Text)
            Assert.Equal("21", f.txt_B_cot.Text)
            f.txt_B_cot.Text = "30"
            f.btn_Chon_TD_Cot.PerformClick()
            Assert.Equal("6", f.txt_H_cot.Text)
            Assert.Equal("28", f.txt_B_cot.Text)
        End Sub

        <Fact>
        Public Sub Tab3And4_CommaCulture_ReadsBackTheRatiosAndStrengthTheyWrite()
            Dim culture = Threading.Thread.CurrentThread.CurrentCulture
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("vi-VN")
            Try
                f.TabControl1.SelectedTab = f.TabPage3
                f.txt_Hd.Text = "500"
                f.cob_Loai_Dam.SelectedIndex = 1
                Assert.Equal("150", f.txt_B11.Text)
                Assert.Equal("250", f.txt_B22.Text)
                f.TabControl1.SelectedTab = f.TabPage4
                f.txt_B_cot.Text = "20"
                f.txt_tai_trongTB.Text = "10" : f.txt_Dien_Chiu_Tai_Cot.Text = "20" : f.txt_An_toan_BT.Text = "1.2"
                f.cob_cap_do_ben_bt.SelectedItem = "B25"
                Assert.Equal("166", f.txt_Dien_tich_cot.Text)
            Finally
                Threading.Thread.CurrentThread.CurrentCulture = culture
            End Try
        End Sub

        <Fact>
        Public Sub RebarTableButton_ShowsTableDialog()
            Dim table = WindowsApplication1.My.MyProject.Forms.frmTra_thep
            Dim shown = False
            AddHandler table.Shown, Sub()
                                        shown = True
                                        table.Close()
                                    End Sub
            f.btn_bang_tra_thep.PerformClick()
            Assert.True(shown)
        End Sub
    End Class
End Namespace

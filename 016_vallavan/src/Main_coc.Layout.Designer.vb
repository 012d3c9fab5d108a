Partial Class Main_coc
    ' The form's designer layout stands in no file of the tree: this is its plainest form, written from the
    ' controls that its code declares and uses (named as the code names them, laid out in a scrolling flow).
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.txt_dkmc = New ComboBox()
        Me.txt_dkm = New ComboBox()
        Me.txt_day_ma = New TextBox()
        Me.txt_rong_ma = New TextBox()
        Me.txt_L2 = New TextBox()
        Me.txt_FA_dai_than = New ComboBox()
        Me.txt_SL_FA_than = New ComboBox()
        Me.txt_Lc_than = New TextBox()
        Me.txt_FA_than = New ComboBox()
        Me.txt_Hc_than = New TextBox()
        Me.txt_L1 = New TextBox()
        Me.txt_L3 = New TextBox()
        Me.txt_A2 = New TextBox()
        Me.txt_Lc_mui = New TextBox()
        Me.txt_A3 = New TextBox()
        Me.txt_SL_FA_mui = New ComboBox()
        Me.txt_A1 = New TextBox()
        Me.txt_Hc_mui = New TextBox()
        Me.txt_FA_mui = New ComboBox()
        Me.txt_dai_mui_coc = New TextBox()
        Me.txt_sl_coc_than = New TextBox()
        Me.txt_sl_coc_mui = New TextBox()
        Me.txt_FA_dai_mui = New ComboBox()
        Me.PictureBox1 = New PictureBox()
        Me.txt_cao_ma = New TextBox()
        Me.txt_dai_thep_mui = New TextBox()
        Me.txt_so_luoi_thep = New TextBox()
        Me.btnVe = New Button()
        Me.ToolStrip1 = New ToolStrip()
        Me.tsb_zalo = New ToolStripLabel()
        Me.tsb_facebook = New ToolStripLabel()
        Me.tsb_youtube = New ToolStripLabel()
        Me.tsb_web = New ToolStripLabel()
        Me.TS_sl_excel = New ToolStripLabel()
        Me.tsb_cad = New ToolStripLabel()
        Me.tsb_link_video = New ToolStripLabel()
        Me.cCococThan = New CheckBox()
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .AutoScroll = True}
        Me.txt_dkmc.Name = "txt_dkmc"
        Me.txt_dkm.Name = "txt_dkm"
        Me.txt_day_ma.Name = "txt_day_ma"
        Me.txt_rong_ma.Name = "txt_rong_ma"
        Me.txt_L2.Name = "txt_L2"
        Me.txt_FA_dai_than.Name = "txt_FA_dai_than"
        Me.txt_SL_FA_than.Name = "txt_SL_FA_than"
        Me.txt_Lc_than.Name = "txt_Lc_than"
        Me.txt_FA_than.Name = "txt_FA_than"
        Me.txt_Hc_than.Name = "txt_Hc_than"
        Me.txt_L1.Name = "txt_L1"
        Me.txt_L3.Name = "txt_L3"
        Me.txt_A2.Name = "txt_A2"
        Me.txt_Lc_mui.Name = "txt_Lc_mui"
        Me.txt_A3.Name = "txt_A3"
        Me.txt_SL_FA_mui.Name = "txt_SL_FA_mui"
        Me.txt_A1.Name = "txt_A1"
        Me.txt_Hc_mui.Name = "txt_Hc_mui"
        Me.txt_FA_mui.Name = "txt_FA_mui"
        Me.txt_dai_mui_coc.Name = "txt_dai_mui_coc"
        Me.txt_sl_coc_than.Name = "txt_sl_coc_than"
        Me.txt_sl_coc_mui.Name = "txt_sl_coc_mui"
        Me.txt_FA_dai_mui.Name = "txt_FA_dai_mui"
        Me.PictureBox1.Name = "PictureBox1"
        Me.txt_cao_ma.Name = "txt_cao_ma"
        Me.txt_dai_thep_mui.Name = "txt_dai_thep_mui"
        Me.txt_so_luoi_thep.Name = "txt_so_luoi_thep"
        Me.btnVe.Name = "btnVe" : Me.btnVe.Text = "btnVe" : Me.btnVe.AutoSize = True
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.tsb_zalo.Name = "tsb_zalo" : Me.tsb_zalo.Text = "tsb_zalo"
        Me.tsb_facebook.Name = "tsb_facebook" : Me.tsb_facebook.Text = "tsb_facebook"
        Me.tsb_youtube.Name = "tsb_youtube" : Me.tsb_youtube.Text = "tsb_youtube"
        Me.tsb_web.Name = "tsb_web" : Me.tsb_web.Text = "tsb_web"
        Me.TS_sl_excel.Name = "TS_sl_excel" : Me.TS_sl_excel.Text = "TS_sl_excel"
        Me.tsb_cad.Name = "tsb_cad" : Me.tsb_cad.Text = "tsb_cad"
        Me.tsb_link_video.Name = "tsb_link_video" : Me.tsb_link_video.Text = "tsb_link_video"
        Me.cCococThan.Name = "cCococThan" : Me.cCococThan.Text = "cCococThan" : Me.cCococThan.AutoSize = True
        Me.ToolStrip1.Items.AddRange(New ToolStripItem() {Me.tsb_zalo, Me.tsb_facebook, Me.tsb_youtube, Me.tsb_web, Me.TS_sl_excel, Me.tsb_cad, Me.tsb_link_video})
        flow.Controls.Add(Me.txt_dkmc)
        flow.Controls.Add(Me.txt_dkm)
        flow.Controls.Add(Me.txt_day_ma)
        flow.Controls.Add(Me.txt_rong_ma)
        flow.Controls.Add(Me.txt_L2)
        flow.Controls.Add(Me.txt_FA_dai_than)
        flow.Controls.Add(Me.txt_SL_FA_than)
        flow.Controls.Add(Me.txt_Lc_than)
        flow.Controls.Add(Me.txt_FA_than)
        flow.Controls.Add(Me.txt_Hc_than)
        flow.Controls.Add(Me.txt_L1)
        flow.Controls.Add(Me.txt_L3)
        flow.Controls.Add(Me.txt_A2)
        flow.Controls.Add(Me.txt_Lc_mui)
        flow.Controls.Add(Me.txt_A3)
        flow.Controls.Add(Me.txt_SL_FA_mui)
        flow.Controls.Add(Me.txt_A1)
        flow.Controls.Add(Me.txt_Hc_mui)
        flow.Controls.Add(Me.txt_FA_mui)
        flow.Controls.Add(Me.txt_dai_mui_coc)
        flow.Controls.Add(Me.txt_sl_coc_than)
        flow.Controls.Add(Me.txt_sl_coc_mui)
        flow.Controls.Add(Me.txt_FA_dai_mui)
        flow.Controls.Add(Me.PictureBox1)
        flow.Controls.Add(Me.txt_cao_ma)
        flow.Controls.Add(Me.txt_dai_thep_mui)
        flow.Controls.Add(Me.txt_so_luoi_thep)
        flow.Controls.Add(Me.btnVe)
        flow.Controls.Add(Me.cCococThan)
        Me.Controls.Add(flow)
        Me.Controls.Add(Me.ToolStrip1)
        Me.ClientSize = New Size(900, 650)
        Me.Name = "Main_coc"
        Me.Text = "Cọc ép"
    End Sub
End Class

Imports System.Windows.Forms

Partial Class MongDonNew
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label62 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents txt_CDTN As TextBox
    Friend WithEvents txt_Ycc As TextBox
    Friend WithEvents Label63 As Label
    Friend WithEvents txt_Hcom As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents txt_Xcc As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_Hcm As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt_Hdm As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btn_XuatMatCat As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lbl_hamluong As System.Windows.Forms.Label
    Friend WithEvents txt_SL_Thep_Cy As System.Windows.Forms.TextBox
    Friend WithEvents lbl_dientich As System.Windows.Forms.Label
    Friend WithEvents txt_SL_Thep_Cx As System.Windows.Forms.TextBox
    Friend WithEvents lbl_SL As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txt_aDai As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txt_FaDai As System.Windows.Forms.ComboBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label88 As System.Windows.Forms.Label
    Friend WithEvents txt_DK_Thep As System.Windows.Forms.ComboBox
    Friend WithEvents Label79 As System.Windows.Forms.Label
    Friend WithEvents Label82 As System.Windows.Forms.Label
    Friend WithEvents Label84 As System.Windows.Forms.Label
    Friend WithEvents Label85 As System.Windows.Forms.Label
    Friend WithEvents btn_vemong As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cob_lop_duoi_x As System.Windows.Forms.CheckBox
    Friend WithEvents txt_FaX As System.Windows.Forms.ComboBox
    Friend WithEvents Label70 As System.Windows.Forms.Label
    Friend WithEvents Label73 As System.Windows.Forms.Label
    Friend WithEvents Label67 As System.Windows.Forms.Label
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents txt_a_Y As System.Windows.Forms.TextBox
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents txt_a_X As System.Windows.Forms.TextBox
    Friend WithEvents txt_FaY As System.Windows.Forms.ComboBox
    Friend WithEvents Label66 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Tab_tien_luong As System.Windows.Forms.TabPage

    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage

    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents cob_HaiLopThepDe As CheckBox
    Friend WithEvents rdb_MongCuTram As RadioButton
    Friend WithEvents rdb_MongDemCat As RadioButton
    Friend WithEvents rdb_MongThuong As RadioButton
    Friend WithEvents cob_Giang As System.Windows.Forms.CheckBox
    Friend WithEvents txt_Ycot As System.Windows.Forms.TextBox
    Friend WithEvents txt_Xcot As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txt_btl As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txt_Hgiang As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txt_CDG As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label

End Class

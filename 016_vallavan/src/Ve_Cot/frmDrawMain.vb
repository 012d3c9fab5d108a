' A settings form that reads drawing and splice options, restores them from the "ByDemands\NT\TKC"
' store through Regs.Get on load and writes them back through Regs.Set when closing. The draw
' button turns the entries into shared SYS_ globals and a dimension style, then sets DialogResult
' to OK so the caller can go on. Cancel sets DialogResult to Cancel instead. Setting QuickDrawing
' to True before the form loads runs the draw step at once, without waiting for a click.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Math

Namespace Ve_Cot
''' <summary>
''' sxDrawMain-Vẽ thống kê cột
''' </summary>
Public Class frmDrawMain

    Public QuickDrawing As Boolean = False

    ''' <summary>
    ''' ttyle is filled with caochu_MD() / 2.5, and btn_Ve_Click multiplies it by 2.5 again. For
    ''' example, a value of 75 shows as 30 and gives a text height of 75.
    ''' </summary>
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ttyle.Text = caochu_MD() / 2.5#
        ' grpTiLeVe is moved onto grpPageSize so the two groups take the same place, and
        ' Form_Control switches between them by visibility.
        Me.grpTiLeVe.Location = Me.grpPageSize.Location

        Me.radKTH_Thong_Thuong.Checked = True
        Me.radKTH_Nha_Dan.Checked = Not Me.radKTH_Thong_Thuong.Checked

        ' Each stored flag is saved as the string from Boolean.ToString, so "True" or "False" is
        ' converted back to Checked. The default is True when nothing is stored.
        Me.radVTNT_Chan_Cot.Checked = Regs.Get("ByDemands\NT\TKC", Me.radVTNT_Chan_Cot.Name, True.ToString, Nothing)
        Me.radVTNT_Giua_Cot.Checked = Not Me.radVTNT_Chan_Cot.Checked
        Me.cbNoiThepSole.Checked = Regs.Get("ByDemands\NT\TKC", Me.cbNoiThepSole.Name, True.ToString, Nothing)

        Me.txtTiLeVeMatDung.Text = Regs.Get("ByDemands\NT\TKC", Me.txtTiLeVeMatDung.Name, 50.0#, Nothing)
        Me.txtKhoangNoiThep.Text = Regs.Get("ByDemands\NT\TKC", Me.txtKhoangNoiThep.Name, 30, Nothing)
        Me.aDauCot.Text = Regs.Get("ByDemands\NT\TKC", Me.aDauCot.Name, 100, Nothing)
        Me.aChanCot.Text = Regs.Get("ByDemands\NT\TKC", Me.aChanCot.Name, "", Nothing)
        Me.aGiuaCot.Text = Regs.Get("ByDemands\NT\TKC", Me.aGiuaCot.Name, 200, Nothing)
        Me.aBoSung.Text = Regs.Get("ByDemands\NT\TKC", Me.aBoSung.Name, 400, Nothing)
        Me.rCotBien.Checked = Regs.Get("ByDemands\NT\TKC", Me.rCotBien.Name, True.ToString, Nothing)
        Me.rCotGiua.Checked = Not Me.rCotBien.Checked
        Me.L2MoiNoi.Text = Regs.Get("ByDemands\NT\TKC", Me.L2MoiNoi.Name, 0, Nothing)

        ' btn_Ve_Click sets DialogResult to OK, and on a modal form that closes it, so FormClosing
        ' still saves the settings.
        If Me.QuickDrawing Then btn_Ve_Click(Nothing, Nothing)
    End Sub

    Private Sub frmDrawMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Regs.Set("ByDemands\NT\TKC", Me.radKTH_Thong_Thuong.Name, Me.radKTH_Thong_Thuong.Checked.ToString, Nothing)
        Regs.Set("ByDemands\NT\TKC", Me.radVTNT_Chan_Cot.Name, Me.radVTNT_Chan_Cot.Checked.ToString, Nothing)
        Regs.Set("ByDemands\NT\TKC", Me.cbNoiThepSole.Name, Me.cbNoiThepSole.Checked.ToString, Nothing)

        ' The scale is saved only when it is positive, so a blank or zero entry keeps the value
        ' stored earlier.
        If Val(Me.txtTiLeVeMatDung.Text) > 0.00001 Then
            Regs.Set("ByDemands\NT\TKC", Me.txtTiLeVeMatDung.Name, Me.txtTiLeVeMatDung.Text, Nothing)
        End If

        Regs.Set("ByDemands\NT\TKC", Me.txtKhoangNoiThep.Name, Me.txtKhoangNoiThep.Text, Nothing)
        Regs.Set("ByDemands\NT\TKC", Me.aDauCot.Name, Me.aDauCot.Text, Nothing)
        Dim aChanCot As Integer = Nothing
        ' A blank, zero or non-integer entry such as "150.5" leaves 0 here. The value of aDauCot
        ' is stored instead, so a blank entry with aDauCot "100" saves "100".
        Integer.TryParse(Me.aChanCot.Text.Trim, aChanCot)

        If aChanCot = 0 Then
            aChanCot = Val(Me.aDauCot.Text)
        End If
        Regs.Set("ByDemands\NT\TKC", "aChanCot", aChanCot.ToString, Nothing)
        Regs.Set("ByDemands\NT\TKC", Me.aGiuaCot.Name, Me.aGiuaCot.Text, Nothing)
        Regs.Set("ByDemands\NT\TKC", Me.aBoSung.Name, Me.aBoSung.Text, Nothing)
        Regs.Set("ByDemands\NT\TKC", Me.rCotBien.Name, Me.rCotBien.Checked.ToString, Nothing)
        Regs.Set("ByDemands\NT\TKC", Me.L2MoiNoi.Name, Me.L2MoiNoi.Text, Nothing)
    End Sub

    Sub Form_Control()
        If Me.radKTH_Nha_Dan.Checked = True Then
            Me.grpTiLeVe.Visible = True
            Me.grpPageSize.Visible = False
            Me.grpViTriNoiThep.Visible = False
        Else
            Me.grpTiLeVe.Visible = False
            Me.grpPageSize.Visible = True
            Me.grpViTriNoiThep.Visible = True
        End If
        Me.grpTiLeVe.Visible = True
        Me.grpPageSize.Visible = False
        Me.grpViTriNoiThep.Visible = True
    End Sub

    ''' <summary>
    ''' Leaving with Cancel exits inside the Using block, so the dialog is disposed and cboPageSize
    ''' is not refilled.
    ''' </summary>
    Private Sub butPageSize_Setup_Click(sender As Object, e As EventArgs) Handles butPageSize_Setup.Click
        Using frm As New frmConfig_PageSize
        With frm
            .lstPageSize.Items.Clear()
            For i As Integer = 1 To SYS_Config_Page_Num
                .lstPageSize.Items.Add(SYS_Config_Page_Size(i).A_Label.Trim)
            Next
            .lstPageSize.SelectedIndex = 0
            If .ShowDialog = DialogResult.Cancel Then
                Exit Sub
            End If
        End With
        End Using
        ' After OK, the combo is rebuilt from the 1-based SYS_Config_Page_Size list and the first
        ' entry is selected.
        Me.cboPageSize.Items.Clear()
        For i As Integer = 1 To SYS_Config_Page_Num
            Me.cboPageSize.Items.Add(SYS_Config_Page_Size(i).A_Label.Trim)
        Next
        Me.cboPageSize.SelectedIndex = 0
    End Sub

    Private Sub radKTH_Nha_Dan_CheckedChanged(sender As Object, e As EventArgs) Handles radKTH_Nha_Dan.CheckedChanged
        Form_Control()
    End Sub

    ''' <summary>
    ''' Switching between the paired radio buttons raises a CheckedChanged event on each, so
    ''' Form_Control can run twice.
    ''' </summary>
    Private Sub radKTH_Thong_Thong_CheckedChanged(sender As Object, e As EventArgs) Handles radKTH_Thong_Thuong.CheckedChanged
        Form_Control()
    End Sub

    Private Sub btn_Ve_Click(sender As Object, e As EventArgs) Handles btn_Ve.Click
        'THIET LAP GIA TRI TY LE GIAY
        Const sxcTyLePhuBi As Double = 2.5#

        ' The text height comes from the scale times 2.5, so a scale of 30 gives a height of 75.
        ' All three SYS_D_TextH globals get that same height.
        Dim sxc_TyLe = Tao_Thep.Maths.ToDouble(ttyle.Text, 30)
        Dim D_TextH_sxc As Double = sxc_TyLe * sxcTyLePhuBi

        ' The dimension style name is SYS_DIMSTYLE_SXC followed by the scale, so each scale gets
        ' its own style.
        SYS_DIM_STYLE = SYS_DIMSTYLE_SXC & sxc_TyLe

        SYS_D_TextH_SMc = D_TextH_sxc
        SYS_D_TextH_BIGc = D_TextH_sxc
        SYS_D_TextH_MIDc = D_TextH_sxc
        SYS_Symbol_A = ky_hieu_rai_thep_MD()
        Create_Dim_Style_SSETUP(SYS_DIMSTYLE_SXC & sxc_TyLe, D_TextH_sxc)
        SYS_Ti_Le_Mat_Dung = sxc_TyLe

        sxc_TyLe1 = sxc_TyLe 'gán vào biến toàn cục

        Dim frm As Active_main = New Active_main
        ' If Kiem_Tra_Ban_Quyen99 returns False, the Active_main form is shown modally through
        ' AutoCAD and none of the settings below are written.
        If Not frm.Kiem_Tra_Ban_Quyen99() Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm)
            Exit Sub
        End If

        ' SelectedIndex starts at 0 while the page list starts at 1, hence the +1. With no
        ' selection, SelectedIndex is -1 and the ID becomes 0.
        SYS_Page_Size_ID = Me.cboPageSize.SelectedIndex + 1

        If Me.radKTH_Thong_Thuong.Checked = True Then
            SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.ThongThuong
        Else
            SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.NhaDan
        End If

        SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.CombineBoth


        If Me.radVTNT_Giua_Cot.Checked = True Then
            SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot
        Else
            SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.ChanCot
        End If
        ' Values below 1 fall back to 30. A blank entry gives 30, and "45" gives 45.
        SYS_Chieu_Dai_Noi_Thep = If(Val(Me.txtKhoangNoiThep.Text) < 1, 30, Val(Me.txtKhoangNoiThep.Text))

        ' Values below 100 fall back to 400. "80" gives 400, and "150" gives 150.
        SYS_DESIGN_Stirrup_A_Sub = If(Val(Me.aBoSung.Text) < 100, 400, Val(Me.aBoSung.Text))

        ' OK tells the caller to go ahead with drawing. The form itself draws nothing.
        DialogResult = DialogResult.OK
        '-------------------------SAY HALLO---------------------
        Dim ed As Editor
        Dim msg As String
        ed = Application.DocumentManager.MdiActiveDocument.Editor
        msg = "SYS_SAY_HELLO2"
        ' Writes the text "SYS_SAY_HELLO2" on a new line of the active document's command line.
        ed.WriteMessage(vbLf & msg)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' The link is marked as visited before the page is opened through OpenShell.
        Me.LinkLabel111.LinkVisited = True
        OpenShell("https://video.example/huong-dan-ve-cot")
    End Sub
End Class
End Namespace

' Runs inside AutoCAD as a dialog that gathers column-drawing settings. On load it restores them
' through Regs.Get under ByDemands\NT\TKC, and on closing it writes them back through Regs.Set.
' The draw button copies the scale, text height, dimension style, splice position and lengths into
' shared SYS_ globals and closes the dialog with OK. If QuickDrawing is set before the form is
' shown, loading applies those globals at once without a click.
Imports Autodesk.AutoCAD.ApplicationServices

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Ve_Cot
Public Class frmDrawMain
    ''' <summary>
    ''' Must be set before the form loads, because Load reads it once and then calls btn_Ve_Click
    ''' with Nothing arguments.
    ''' </summary>
    Public QuickDrawing As Boolean = False
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '--------------------------------------------
        ttyle.Text = mdl_setup_vallavan.caochu_MD() / 2.5#

        ' Puts grpTiLeVe in the same spot as grpPageSize, so whichever group Form_Control shows
        ' appears in one place.
        grpTiLeVe.Location = grpPageSize.Location
        radKTH_Thong_Thuong.Checked = True
        radKTH_Nha_Dan.Checked = Not radKTH_Thong_Thuong.Checked
        ' Flags are stored as the text of Boolean.ToString ("True"/"False"), which CBool reads
        ' back; the default is CStr(True).
        radVTNT_Chan_Cot.Checked = CBool(Regs.Get("ByDemands\NT\TKC", radVTNT_Chan_Cot.Name, CStr(True), Nothing))
        radVTNT_Giua_Cot.Checked = Not radVTNT_Chan_Cot.Checked
        cbNoiThepSole.Checked = CBool(Regs.Get("ByDemands\NT\TKC", cbNoiThepSole.Name, CStr(True), Nothing))

        txtTiLeVeMatDung.Text = Regs.Get("ByDemands\NT\TKC", txtTiLeVeMatDung.Name, "50", Nothing)
        txtKhoangNoiThep.Text = Regs.Get("ByDemands\NT\TKC", txtKhoangNoiThep.Name, "30", Nothing)
        aDauCot.Text = Regs.Get("ByDemands\NT\TKC", aDauCot.Name, "100", Nothing)
        ' The default here is empty, but FormClosing always stores a number for this key, taken
        ' from aDauCot when needed.
        aChanCot.Text = Regs.Get("ByDemands\NT\TKC", aChanCot.Name, "", Nothing)
        aGiuaCot.Text = Regs.Get("ByDemands\NT\TKC", aGiuaCot.Name, "200", Nothing)
        aBoSung.Text = Regs.Get("ByDemands\NT\TKC", aBoSung.Name, "400", Nothing)
        rCotBien.Checked = CBool(Regs.Get("ByDemands\NT\TKC", rCotBien.Name, CStr(True), Nothing))
        rCotGiua.Checked = Not rCotBien.Checked
        L2MoiNoi.Text = Regs.Get("ByDemands\NT\TKC", L2MoiNoi.Name, "0", Nothing)


        If QuickDrawing Then
            btn_Ve_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub frmDrawMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Regs.Set("ByDemands\NT\TKC", radKTH_Thong_Thuong.Name, radKTH_Thong_Thuong.Checked.ToString, Nothing)
        Regs.Set("ByDemands\NT\TKC", radVTNT_Chan_Cot.Name, radVTNT_Chan_Cot.Checked.ToString, Nothing)
        Regs.Set("ByDemands\NT\TKC", cbNoiThepSole.Name, cbNoiThepSole.Checked.ToString, Nothing)

        ' The scale is saved only when its value exceeds 0.00001, so an empty or zero entry keeps
        ' the previously stored scale.
        If Val(txtTiLeVeMatDung.Text) > 0.00001 Then Regs.Set("ByDemands\NT\TKC", txtTiLeVeMatDung.Name, txtTiLeVeMatDung.Text, Nothing)
        Regs.Set("ByDemands\NT\TKC", txtKhoangNoiThep.Name, txtKhoangNoiThep.Text, Nothing)

        Regs.Set("ByDemands\NT\TKC", aDauCot.Name, aDauCot.Text, Nothing)
        Dim acm As Integer = 0
        ' For example, aChanCot "" fails TryParse and leaves acm 0, so with aDauCot "100" the
        ' value stored is "100".
        Integer.TryParse(aChanCot.Text.Trim, acm)
        If acm = 0 Then acm = CInt(Val(aDauCot.Text))
        Regs.Set("ByDemands\NT\TKC", "aChanCot", acm.ToString, Nothing)

        Regs.Set("ByDemands\NT\TKC", aGiuaCot.Name, aGiuaCot.Text, Nothing)

        Regs.Set("ByDemands\NT\TKC", aBoSung.Name, aBoSung.Text, Nothing)

        Regs.Set("ByDemands\NT\TKC", rCotBien.Name, rCotBien.Checked.ToString, Nothing)

        Regs.Set("ByDemands\NT\TKC", L2MoiNoi.Name, L2MoiNoi.Text, Nothing)

    End Sub

    Sub Form_Control()
        If radKTH_Nha_Dan.Checked Then
            grpTiLeVe.Visible = True
            grpPageSize.Visible = False
            grpViTriNoiThep.Visible = False
        Else
            grpTiLeVe.Visible = False
            grpPageSize.Visible = True
            grpViTriNoiThep.Visible = True
        End If
        ' These run after the branch, so for either radio the result is grpTiLeVe and
        ' grpViTriNoiThep shown and grpPageSize hidden.
        grpTiLeVe.Visible = True
        grpPageSize.Visible = False
        grpViTriNoiThep.Visible = True
    End Sub

    Private Sub butPageSize_Setup_Click(sender As Object, e As EventArgs) Handles butPageSize_Setup.Click
        '/-------------------------------
        Dim frmPageSize As New frmConfig_PageSize
        With frmPageSize
            .lstPageSize.Items.Clear()
            Dim i As Integer

            ' The page-size table is indexed from 1 to SYS_Config_Page_Num, while the list box is
            ' indexed from 0.
            For i = 1 To mdlCAD.SYS_Config_Page_Num
                .lstPageSize.Items.Add(mdlCAD.SYS_Config_Page_Size(i).A_Label.Trim())
            Next
            .lstPageSize.SelectedIndex = 0
            '--------------------------------------------------------
            If Not (.ShowDialog() = System.Windows.Forms.DialogResult.Cancel) Then
                cboPageSize.Items.Clear()
                For i = 1 To mdlCAD.SYS_Config_Page_Num
                    cboPageSize.Items.Add(mdlCAD.SYS_Config_Page_Size(i).A_Label.Trim())
                Next
                cboPageSize.SelectedIndex = 0
            End If

        End With
        '/-------------------------------
    End Sub

    Private Sub radKTH_Nha_Dan_CheckedChanged(sender As Object, e As EventArgs) Handles radKTH_Nha_Dan.CheckedChanged
        Form_Control()
    End Sub


    ''' <summary>
    ''' Both radio handlers call Form_Control, so one click that checks one radio and unchecks the
    ''' other runs it twice.
    ''' </summary>
    Private Sub radKTH_Thong_Thong_CheckedChanged(sender As Object, e As EventArgs) Handles radKTH_Thong_Thuong.CheckedChanged
        Form_Control()

    End Sub

    Private Sub btn_Ve_Click(sender As Object, e As EventArgs) Handles btn_Ve.Click
        ' Load set ttyle to caochu_MD()/2.5, so the text height at = acm*2.5 restores that height.
        ' For example, ttyle "20" gives at 50 and style SYS_DIMSTYLE_SXC & "20".
        Dim acm As Double = mdl_MatBangLuoi.ToDouble(ttyle.Text, 30)
        Dim at As Double = acm * 2.5
        SYS_DIM_STYLE = SYS_DIMSTYLE_SXC & CStr(acm)
        SYS_D_TextH_SMc = at
        SYS_D_TextH_BIGc = at
        SYS_D_TextH_MIDc = at
        SYS_Symbol_A = ky_hieu_rai_thep_MD()
        mdl_Add_Dim_cao_chu.Create_Dim_Style_SSETUP(SYS_DIMSTYLE_SXC & CStr(acm), at)

        mdlCAD.SYS_Ti_Le_Mat_Dung = acm
        sxc_TyLe1 = acm
        '---------------------------------------------------
        Dim CheckCopy As New Active_main
        ' When this check fails the method exits before DialogResult is set, but the scale and
        ' text-height globals above are already changed.
        If Not (CheckCopy.Kiem_Tra_Ban_Quyen99()) Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(CheckCopy)
            Exit Sub
        End If
        '-----------------------------------------------------

        SYS_Page_Size_ID = cboPageSize.SelectedIndex + 1

        If radKTH_Thong_Thuong.Checked Then
            SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.ThongThuong
        Else
            SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.NhaDan
        End If
        ' This overwrites the branch above, so the mode is CombineBoth whichever radio is checked.
        SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.CombineBoth

        If radVTNT_Giua_Cot.Checked Then
            SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot
        Else
            SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.ChanCot
        End If
        ' Values below 1 fall back to 30. For example, "" gives 30 and "45" gives 45.
        SYS_Chieu_Dai_Noi_Thep = If(Val(txtKhoangNoiThep.Text) < 1, 30, Val(txtKhoangNoiThep.Text))

        ' Values below 100 fall back to 400. For example, "50" gives 400.
        SYS_DESIGN_Stirrup_A_Sub = If(Val(aBoSung.Text) < 100, 400, Val(aBoSung.Text))
        '------------------------------------------------------------------------------------
        DialogResult = System.Windows.Forms.DialogResult.OK

        '------------------------------------------------------------------------------------
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' DialogResult is already OK here, so the message is written to the active document's
        ' command line as the modal form closes.
        Dim kq As String = "SYS_SAY_HELLO2"
        ed.WriteMessage(vbLf & kq)
        '------------------------------------------------------------------------------------

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Cancelling skips the globals, but FormClosing still saves the control values.
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marks the link as visited before OpenShell opens the page.
        LinkLabel111.LinkVisited = True
        ' Open the web page. 
        OpenShell("https://www.youtube.com/watch?v=lgOKmHPbArc&t=52s")
    End Sub
End Class
End Namespace

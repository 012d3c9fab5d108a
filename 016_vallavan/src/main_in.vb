' Collects plot settings for AutoCAD and starts a plot from a small dialog. Picking a printer
' fills the paper list from the shared media list, and OK copies the chosen printer, paper, style
' sheet and orientation into SYS_Config_in before it calls Plot_Progress. Print windows can first
' be built from lines the user selects in the drawing, and they are stored in the shared
' SYS_Window_List. The remaining handlers move the form by dragging a panel, open external links,
' and enlarge the link icons while the mouse is over them.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports vallavan.Module_vallavan
Imports vallavan.mdl_In
Imports vallavan.molFunc2

Public Class main_in

    'Di chuyen FORM ************************
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point
    'End: Di chuyen FORM ***********************

    Private Sub butCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butCancel.Click
        Me.Close()
    End Sub

    Private Sub butOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butOK.Click
        ' The check uses <= 0, so the first printer entry is also refused as "no printer chosen".
        If cboPloter.SelectedIndex <= 0 Then MsgBox("Chưa chọn máy in!", MsgBoxStyle.Information, "Thong norlazo:") : Exit Sub
        If cboMediaName.SelectedIndex < 0 Then MsgBox("Chưa chọn khổ giấy!", MsgBoxStyle.Information, "Thong norlazo:") : Exit Sub
        SYS_Config_in.A_Ploter = cboPloter.SelectedItem
        SYS_Config_in.B_MediaName = cboMediaName.SelectedItem
        SYS_Config_in.C_Style_Sheet = cboStyle_Sheet.SelectedItem
        If radORIEN_Auto.Checked Then SYS_Config_in.D_Huong_Kho_Giay = SYS_ID_HUONG_KHO_GIAY_01_AUTO
        If radORIEN_0.Checked Then SYS_Config_in.D_Huong_Kho_Giay = SYS_ID_HUONG_KHO_GIAY_02_0
        If radORIEN_90.Checked Then SYS_Config_in.D_Huong_Kho_Giay = SYS_ID_HUONG_KHO_GIAY_03_90
        ' The form is disabled while Plot_Progress runs, so OK cannot be clicked again during the
        ' plot.
        Me.Enabled = False

        ' The media list is 1-based, while combo indexes start at 0. Combo index 2 therefore reads
        ' element 3, which matches how the combo was filled.
        Plot_Progress(SYS_Config_in.A_Ploter, SYS_Canonical_Media_List(cboMediaName.SelectedIndex + 1).A_OrgName _
                      , SYS_Config_in.C_Style_Sheet, chkTu_Xac_Dinh_Vung_In.Checked)


        ' The settings are saved only after the plot call returns, and then the dialog closes.
        Save_Config_in()
        Me.Close()

    End Sub

    Private Sub butChon_Vung_In_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butChon_Vung_In.Click
        Dim List_Window_Select As New ArrayList
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim oSelSet As SelectionSet

        ' The filter allows only LINE entities, so selected objects of other types are ignored
        ' when building windows.
        Dim acSelFtrTypes(0) As TypedValue
        acSelFtrTypes.SetValue(New TypedValue(DxfCode.Start, "LINE"), 0)

        Dim acSelFtr As SelectionFilter = New SelectionFilter(acSelFtrTypes)
        Dim Rc As PromptSelectionResult
        Rc = ed.GetSelection(acSelFtr)
        ' Do something with the selection
        If Rc.Status = PromptStatus.Cancel Then chkTu_Xac_Dinh_Vung_In.Checked = True : Exit Sub
        oSelSet = Rc.Value
        If oSelSet Is Nothing Then chkTu_Xac_Dinh_Vung_In.Checked = True : Exit Sub
        ' The old list is emptied and then replaced by the windows built from the selection. The
        ' second checkbox records that a manual area now exists.
        SYS_Window_List.Clear()
        SYS_Window_List = Get_Window_List_From_SelectionSet(oSelSet)
        chkChon_Vung_In.Checked = True
    End Sub

    ''' <summary>
    ''' Changing the printer reloads its media, rebuilds the paper combo from elements 1 to
    ''' SYS_Canonical_Media_Num, and then tries to reselect the saved paper name after trimming it.
    ''' </summary>
    Private Sub cboPloter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPloter.SelectedIndexChanged
        Dim i As Integer
        Get_Media_List(cboPloter.SelectedItem)
        cboMediaName.Items.Clear()
        For i = 1 To SYS_Canonical_Media_Num
            cboMediaName.Items.Add(SYS_Canonical_Media_List(i).B_ShowName)
        Next
        Form_Select_Combo_by_Item_in(cboMediaName, SYS_Config_in.B_MediaName.Trim)
    End Sub

    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'Di chuyen FORM **************************************
        Dim w As Integer = System.Windows.Forms.SystemInformation.VirtualScreen.Width
        Dim h As Integer = System.Windows.Forms.SystemInformation.VirtualScreen.Height

        If drag = True Then
            ' The new position is the form's start position plus how far the cursor has moved. If
            ' the form started at (100,100) and the cursor went from (500,400) to (450,380), the
            ' form moves to (50,80).
            Dim deltaPosition As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim updatedLocation As Point = Point.Add(dragForm, New Size(deltaPosition))

            ' The position is clamped to the virtual screen. A 300-wide form dragged to X 1700 on
            ' a 1920-wide screen stops at X 1620.
            If updatedLocation.X < 0 Then updatedLocation.X = 0
            If updatedLocation.Y < 0 Then updatedLocation.Y = 0

            If (updatedLocation.X + Me.Width) > w Then updatedLocation.X = w - Me.Width
            If (updatedLocation.Y + Me.Height) > h Then updatedLocation.Y = h - Me.Height
            Me.Location = updatedLocation

        End If
        'End: Di chuyen FORM **********************************
    End Sub

    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        'Di chuyen FORM **************************************
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location

        'End: Di chuyen FORM *******************************
    End Sub

    Private Sub btnThuNho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("https://www.youtube.com/watch?v=example") With {.UseShellExecute = True})
    End Sub

    Private Sub btnDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


    Private Sub pic_vallaVan_Click(ByVal sender As Object, ByVal e As EventArgs) Handles pic_vallaVan.Click
        OpenShell(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        OpenShell(link_FB)

    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        OpenShell(link_ZL)

    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        OpenShell(link_YTB)

    End Sub
    ''' <summary>
    ''' All four link icons share one stored size. Each MouseEnter saves it and the matching
    ''' MouseLeave restores it, which relies on only one icon being hovered at a time.
    ''' </summary>
    Dim initialSize As System.Drawing.Size

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size

        ' The icon grows by 10% of its current size, so a 40x40 picture becomes 44x44. The Double
        ' results are converted to Integer for Drawing.Size.
        pic_vallaVan.Size = pic_vallaVan.Size + New Drawing.Size(pic_vallaVan.Width * 0.1,
                                                                  pic_vallaVan.Height * 0.1)

    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub

    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size

        pic_zalo.Size = pic_zalo.Size + New Drawing.Size(pic_zalo.Width * 0.1,
                                                                  pic_zalo.Height * 0.1)
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size

        pic_youtube.Size = pic_youtube.Size + New Drawing.Size(pic_youtube.Width * 0.1,
                                                                  pic_youtube.Height * 0.1)
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size

        Pic_facebook.Size = Pic_facebook.Size + New Drawing.Size(Pic_facebook.Width * 0.1,
                                                                  Pic_facebook.Height * 0.1)
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

End Class

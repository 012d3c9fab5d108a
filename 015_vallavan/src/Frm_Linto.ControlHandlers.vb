' Drives the lintel form: it drags the window, swaps pictures and inputs for the chosen lintel
' type, opens addresses from the toolbar, and hands work back to AutoCAD. The three Panel1 mouse
' handlers share the fields drag, dragCursor and dragForm, and MouseDown must run first to fill
' them. Every lintel radio button routes to hinh_anh_lanhto. Tuong_Xay_chen draws through
' Addline1, NetCatX and HacthHCN, always passing the X0, Y0 offset.
Imports Autodesk.AutoCAD.ApplicationServices

Partial Class Frm_Linto
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a 100-unit vertical tick down from points 1 and 4 and a 150-unit tick up from points 2
    ''' and 3, joins each pair of tick ends with NetCatX, and then hatches the two bands this
    ''' encloses.
    ''' </summary>
    Public Sub Tuong_Xay_chen(X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, X3 As Double, Y3 As Double, X4 As Double, Y4 As Double, X0 As Double, Y0 As Double)
        Addline1(X1, Y1, X1, Y1 - 100, LA_BT, X0, Y0, Nothing)
        Addline1(X4, Y4, X4, Y4 - 100, LA_BT, X0, Y0, Nothing)

        Addline1(X2, Y2, X2, Y2 + 150, LA_BT, X0, Y0, Nothing)
        Addline1(X3, Y3, X3, Y3 + 150, LA_BT, X0, Y0, Nothing)
        NetCatX(X1, Y1 - 100, X4, Y4 - 100, LA_KHAC, bv_thep, X0, Y0)
        NetCatX(X2, Y2 + 150, X3, Y3 + 150, LA_KHAC, bv_thep, X0, Y0)

        ' Upper band runs from (X2,Y2) to (X3,Y3+150) and lower band from (X1,Y1-100) to (X4,Y4),
        ' both with ANSI31 at twice hatch_bt_MD.
        HacthHCN(X2, Y2, X3, Y3 + 150, LA_KHAC, LA_KHAC, "ANSI31", True, hatch_bt_MD * 2, X0, Y0)
        HacthHCN(X1, Y1 - 100, X4, Y4, LA_KHAC, LA_KHAC, "ANSI31", True, hatch_bt_MD * 2, X0, Y0)

    End Sub
    Private Sub Panel1_MouseUp(sender As Object, e As MouseEventArgs)
        drag = False
    End Sub

    ''' <summary>
    ''' New location is dragForm plus the cursor's movement since MouseDown. For example, with
    ''' dragForm (100,100) and dragCursor (500,400), a cursor at (520,390) gives dif (20,-10) and pt
    ''' (120,90).
    ''' </summary>
    Private Sub Panel1_MouseMove(sender As Object, e As MouseEventArgs)
        Dim iWidth = SystemInformation.VirtualScreen.Width
        Dim iHeight = SystemInformation.VirtualScreen.Height
        If drag Then
            Dim dif As Drawing.Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim pt As Drawing.Point = Point.Add(dragForm, New Size(dif))
            If pt.X < 0 Then
                pt.X = 0
            End If

            If pt.Y < 0 Then
                pt.Y = 0
            End If

            ' Keeps the form inside 0..VirtualScreen size; with a 1920-wide screen, an 800-wide
            ' form and pt.X 1200, pt.X becomes 1120.
            If pt.X + Me.Width > iWidth Then
                pt.X = iWidth - Me.Width
            End If

            If pt.Y + Me.Height > iHeight Then
                pt.Y = iHeight - Me.Height
            End If
            Location = pt
        End If

    End Sub

    ''' <summary>
    ''' Captures the cursor and form positions as the fixed origin that MouseMove measures from
    ''' until MouseUp clears drag.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        drag = True
        dragCursor = Cursor.Position
        dragForm = Location
    End Sub

    Private Sub btnThuNho_Click(sender As Object, e As EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Switching radios raises CheckedChanged on both the old and the new button, so the refresh
    ''' can run twice; the last run sees the final checked state.
    ''' </summary>
    Private Sub R_lanhto_CheckedChanged(sender As Object, e As EventArgs) Handles Ra_melronia.CheckedChanged
        hinh_anh_lanhto()
    End Sub

    Private Sub R_o_vang_CheckedChanged(sender As Object, e As EventArgs) Handles Ra_o_vang.CheckedChanged
        hinh_anh_lanhto()
    End Sub

    ''' <summary>
    ''' Shows the picture and inputs for the chosen lintel type and writes its code (1, 2 or 3) to
    ''' txt_melronia. B2, H2, Fi3, A3, Fi4, A4 and their labels are visible only for type 3. If no
    ''' radio is checked, nothing changes.
    ''' </summary>
    Sub hinh_anh_lanhto()
        If Ra_melronia.Checked = True Then
            txt_melronia.Text = 1
            Pic_MelroNia.Visible = True
            Pic_melronia_dung.Visible = False
            Pic_o_Vang.Visible = False

            txtB2.Visible = False
            txtH2.Visible = False
            txtFi3.Visible = False
            txtA3.Visible = False
            txtFi4.Visible = False
            txtA4.Visible = False

            Label9.Visible = False
            Label10.Visible = False
            Label13.Visible = False
            Label14.Visible = False
            Label18.Visible = False
            Label19.Visible = False
            Label20.Visible = False
            Label21.Visible = False
            Label22.Visible = False
            Label23.Visible = False
        ElseIf Ra_melronia_dung.Checked = True Then
            txt_melronia.Text = 2
            Pic_MelroNia.Visible = False
            Pic_melronia_dung.Visible = True
            Pic_o_Vang.Visible = False

            txtB2.Visible = False
            txtH2.Visible = False
            txtFi3.Visible = False
            txtA3.Visible = False
            txtFi4.Visible = False
            txtA4.Visible = False

            Label9.Visible = False
            Label10.Visible = False
            Label13.Visible = False
            Label14.Visible = False
            Label18.Visible = False
            Label19.Visible = False
            Label20.Visible = False
            Label21.Visible = False
            Label22.Visible = False
            Label23.Visible = False

        ElseIf Ra_o_vang.Checked = True Then
            txt_melronia.Text = 3
            Pic_MelroNia.Visible = False
            Pic_melronia_dung.Visible = False
            Pic_o_Vang.Visible = True

            txtB2.Visible = True
            txtH2.Visible = True
            txtFi3.Visible = True
            txtA3.Visible = True
            txtFi4.Visible = True
            txtA4.Visible = True

            Label9.Visible = True
            Label10.Visible = True
            Label13.Visible = True
            Label14.Visible = True
            Label18.Visible = True
            Label19.Visible = True
            Label20.Visible = True
            Label21.Visible = True
            Label22.Visible = True
            Label23.Visible = True
        End If
    End Sub

    Private Sub tsb_zalo_Click(sender As Object, e As EventArgs) Handles tsb_zalo.Click
        OpenBrowser(link_ZL)
    End Sub

    Private Sub tsb_facebook_Click(sender As Object, e As EventArgs) Handles tsb_facebook.Click
        OpenBrowser(link_FB)
    End Sub

    Private Sub tsb_youtube_Click(sender As Object, e As EventArgs) Handles tsb_youtube.Click
        OpenBrowser(link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As Object, e As EventArgs) Handles tsb_web.Click
        OpenBrowser(link_WB)
    End Sub

    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        ' Marks the link as visited so it shows in the visited colour.
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_LTO)
    End Sub

    Private Sub R_lanhto_dung_CheckedChanged(sender As Object, e As EventArgs) Handles Ra_melronia_dung.CheckedChanged
        hinh_anh_lanhto()
    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        View_AutoCAD()
    End Sub

    ''' <summary>
    ''' Closing first raises FormClosing, which saves settings; the trailing space in the command
    ''' string acts as Enter. The command runs without echo in the active document, for both
    ''' bTKL_cad and Button3.
    ''' </summary>
    Private Sub bTKL_cad_Click(sender As Object, e As EventArgs) Handles bTKL_cad.Click, Button3.Click
        Me.Close()
        Dim doc1 As Document = Core.Application.DocumentManager.MdiActiveDocument
        doc1.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        OpenBrowser(link_Video_TKL)
    End Sub

    Private Sub Frm_Linto_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, including the one from bTKL_cad, and saves under the key "MELRONIA".
        SaveFormSertting(Me, "MELRONIA")
    End Sub
End Class

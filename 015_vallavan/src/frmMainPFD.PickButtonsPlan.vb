' Event handlers of the main pile-foundation form let the user pick geometry in the drawing and
' edit the pile and column data behind it. Pick handlers hide the form, collect points through
' Get_Point2, and check the shared flag SYS_GET_OUT2 after each pick. They turn the points into
' offsets from the pile cap centre, using the cap size in txtGEO_Lx and txtGEO_Ly, and write the
' results into text boxes or the pile grid before showing the form again. Grid and column-table
' edits end with Get_Data, and column edits first call Relist_Column_List, so the form is
' refreshed after each change. Draw_MB_Mong draws the plan at a picked origin from the first pile
' cap table row.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Imports Microsoft.Win32
Imports System.Data.OleDb

Imports System.Runtime.InteropServices
Imports vallavan.Mat_Bang_Dam

Partial Public Class frmMainPFD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the pile cap's left edge and both edges of the upper beam, writes the width and centre
    ''' offset to the upper fields, and copies them to the lower fields. Example: cap edge X=1000,
    ''' beam edges 1200 and 1500, Lx=2000 gives width 300 and offset (1350-1000)-1000 = -650, which
    ''' is the beam centre's distance from the cap centre.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click

        ' The form is hidden so the user can pick in the drawing; every path, including a cancel,
        ' reaches exit_ and shows it again.
        Me.Hide()
        ' The cancel flag is reset first so a cancel left over from an earlier pick does not abort
        ' this one.
        SYS_GET_OUT2 = False
        Dim pnt0 As Point3d = Get_Point2("\nClick cạnh trái của đài cọc: ")

        If SYS_GET_OUT2 = True Then GoTo exit_
        Dim pnt1 As Point3d = Get_Point2("\nClick cạnh trái của giằng: ")

        If SYS_GET_OUT2 = True Then GoTo exit_
        Dim pnt2 As Point3d = Get_Point2("\nClick cạnh phải của giằng: ")

        If SYS_GET_OUT2 = True Then GoTo exit_

        ' Only X matters here; Math.Round uses banker's rounding, so a width of 300.5 becomes 300.
        Dim Beam_BU As Decimal = Math.Round(Math.Abs(pnt1.X - pnt2.X))
        Dim Beam_Lx As Decimal = CDbl(txtGEO_Lx.Text)
        ' Half the cap length is subtracted because the offset is measured from the cap centre,
        ' not from its left edge.
        Dim Beam_XU As Decimal = -Beam_Lx / 2 + Math.Round(((pnt2.X + pnt1.X) / 2 - pnt0.X))

        txtGEO_Beam_BU.Text = Beam_BU
        txtGEO_Beam_XU.Text = Beam_XU

        txtGEO_Beam_BD.Text = Beam_BU
        txtGEO_Beam_XD.Text = Beam_XU

exit_:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Uses the same picks and formula as Button4_Click but writes only the lower beam fields, so
    ''' that beam can differ from the upper one.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        Me.Hide()
        SYS_GET_OUT2 = False
        Dim pnt0 As Point3d = Get_Point2("\nClick cạnh trái của đài cọc: ")

        If SYS_GET_OUT2 = True Then GoTo exit_
        Dim pnt1 As Point3d = Get_Point2("\nClick cạnh trái của giằng: ")

        If SYS_GET_OUT2 = True Then GoTo exit_
        Dim pnt2 As Point3d = Get_Point2("\nClick cạnh phải của giằng: ")

        If SYS_GET_OUT2 = True Then GoTo exit_

        Dim Beam_BU As Decimal = Math.Round(Math.Abs(pnt1.X - pnt2.X))
        Dim Beam_Lx As Decimal = CDbl(txtGEO_Lx.Text)
        Dim Beam_XU As Decimal = -Beam_Lx / 2 + Math.Round(((pnt2.X + pnt1.X) / 2 - pnt0.X))

        txtGEO_Beam_BD.Text = Beam_BU
        txtGEO_Beam_XD.Text = Beam_XU

exit_:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Works like Button4_Click along Y. The bottom cap edge and the beam's lower and upper edges
    ''' give the left beam's width and offset from the cap centre, and these are copied to the right
    ''' beam as well.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click

        Me.Hide()
        SYS_GET_OUT2 = False
        Dim pnt0 As Point3d = Get_Point2("\nClick cạnh dưới của đài cọc: ")

        If SYS_GET_OUT2 = True Then GoTo exit_
        Dim pnt1 As Point3d = Get_Point2("\nClick cạnh dưới của giằng: ")

        If SYS_GET_OUT2 = True Then GoTo exit_
        Dim pnt2 As Point3d = Get_Point2("\nClick cạnh trên của giằng: ")

        If SYS_GET_OUT2 = True Then GoTo exit_

        Dim Beam_BL As Decimal = Math.Round(Math.Abs(pnt1.Y - pnt2.Y))
        Dim Beam_Ly As Decimal = CDbl(txtGEO_Ly.Text)
        ' Example: cap bottom Y=0, beam edges 400 and 700, Ly=1600 gives width 300 and offset
        ' 550-800 = -250.
        Dim Beam_YL As Decimal = -Beam_Ly / 2 + Math.Round((pnt2.Y + pnt1.Y) / 2 - pnt0.Y)

        txtGEO_Beam_BL.Text = Beam_BL
        txtGEO_Beam_YL.Text = Beam_YL

        txtGEO_Beam_BR.Text = Beam_BL
        txtGEO_Beam_YR.Text = Beam_YL

exit_:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Works like Button11_Click but writes only the right beam fields.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click

        Me.Hide()
        SYS_GET_OUT2 = False
        Dim pnt0 As Point3d = Get_Point2("\nClick cạnh dưới của đài cọc: ")

        If SYS_GET_OUT2 = True Then GoTo exit_
        Dim pnt1 As Point3d = Get_Point2("\nClick cạnh dưới của giằng: ")

        If SYS_GET_OUT2 = True Then GoTo exit_
        Dim pnt2 As Point3d = Get_Point2("\nClick cạnh trên của giằng: ")

        If SYS_GET_OUT2 = True Then GoTo exit_

        Dim Beam_BL As Decimal = Math.Round(Math.Abs(pnt1.Y - pnt2.Y))
        Dim Beam_Ly As Decimal = CDbl(txtGEO_Ly.Text)
        Dim Beam_YL As Decimal = -Beam_Ly / 2 + Math.Round((pnt2.Y + pnt1.Y) / 2 - pnt0.Y)

        txtGEO_Beam_BR.Text = Beam_BL
        txtGEO_Beam_YR.Text = Beam_YL
exit_:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Adds piles from picked centre points. Each point becomes an (X, Y) offset from the cap
    ''' centre, computed from the cap's left and bottom edges and Lx, Ly. It is appended to the grid
    ''' unless a row already holds the same offset.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click

        Me.Hide()
        SYS_GET_OUT2 = False

        Dim ptCoso1 As Point3d = Get_Point2("\nChọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo exit_

        Dim ptCoso2 As Point3d = Get_Point2("\nChọn cạnh bên dưới của đài cọc ")
        If SYS_GET_OUT2 = True Then GoTo exit_

        Dim Array_Point2 As New ArrayList

        Array_Point2 = Get_Point2_Array2("Chọn các điểm tim cọc: ")
        ' An empty list ends the command without touching the grid.
        If Array_Point2.Count = 0 Then GoTo exit_

        Dim Kc_x As Integer
        Dim Kc_y As Integer

        ' Assigning to Integer rounds the cap size.
        Kc_x = CDbl(txtGEO_Lx.Text)
        Kc_y = CDbl(txtGEO_Ly.Text)

        Dim px As Integer
        Dim py As Integer

        For Each Point2 As Point3d In Array_Point2

            ' Example: left edge X=0, Lx=2000 and a pick at X=400 give px = -1000 + 400 = -600;
            ' the Integer targets round away any fraction.
            px = (-Kc_x) / 2 + Point2.X - ptCoso1.X
            py = (-Kc_y) / 2 + Point2.Y - ptCoso2.Y

            Dim find As Boolean = False
            ' The duplicate check compares columns 1 and 2 of every existing row, so picking the
            ' same centre twice adds only one pile.
            For i = 1 To dataPILE_Pile.RowCount
                If px = dataPILE_Pile.Item(1, i - 1).Value And py = dataPILE_Pile.Item(2, i - 1).Value Then
                    find = True
                    Exit For
                End If
            Next

            If find = False Then
                ' Scanning column 0 instead of using the row count keeps numbers unique after rows
                ' are removed from the middle. With an empty grid n stays 0, so the first pile
                ' gets 1.
                Dim n As Integer = 0
                For i = 1 To dataPILE_Pile.RowCount
                    If CInt(dataPILE_Pile.Item(0, i - 1).Value) > n Then n = CInt(dataPILE_Pile.Item(0, i - 1).Value)
                Next
                dataPILE_Pile.RowCount = dataPILE_Pile.RowCount + 1

                ' A new row is numbered one above the highest existing number.
                dataPILE_Pile.Item(0, dataPILE_Pile.RowCount - 1).Value = n + 1
                dataPILE_Pile.Item(1, dataPILE_Pile.RowCount - 1).Value = px
                dataPILE_Pile.Item(2, dataPILE_Pile.RowCount - 1).Value = py
            End If
        Next

        ' Get_Data runs once after all points are processed, not once per point.
        Get_Data()
exit_:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Removes the selected pile by shifting each later row's number and coordinates up one place
    ''' and then dropping the last row. Numbers move with their piles, so the remaining piles are
    ''' not renumbered.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        If dataPILE_Pile.SelectedRows.Count = 0 Then Exit Sub
        Dim Selected_Row As Integer = dataPILE_Pile.SelectedRows.Item(0).Index
        If Selected_Row < 0 Then Exit Sub

        ' The bound stops at RowCount-2 so ii+1 stays a valid row; when the last row is selected
        ' the loop is skipped and only the row count shrinks.
        For ii = Selected_Row To dataPILE_Pile.RowCount - 2
            dataPILE_Pile.Item(0, ii).Value = dataPILE_Pile.Item(0, ii + 1).Value
            dataPILE_Pile.Item(1, ii).Value = dataPILE_Pile.Item(1, ii + 1).Value
            dataPILE_Pile.Item(2, ii).Value = dataPILE_Pile.Item(2, ii + 1).Value
        Next

        dataPILE_Pile.RowCount = dataPILE_Pile.RowCount - 1

        Get_Data()
    End Sub

    ''' <summary>
    ''' Builds a new column row from the form's column fields and appends it to the shared column
    ''' table; shape is fixed at 1 and the three sh values start at 0.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim aRow2 As DataRow
        aRow2 = molSYS_VAR2.Data_Column_Table.NewRow

        aRow2("shape") = 1
        aRow2("cx") = CDbl(txtCOL_Cx.Text)
        aRow2("cy") = CDbl(txtCOL_Cy.Text)
        aRow2("x") = CDbl(txtCOL_X.Text)
        aRow2("y") = CDbl(txtCOL_Y.Text)
        aRow2("ncx") = CDbl(cboCOL_NCx.SelectedItem)
        aRow2("ncy") = CDbl(cboCOL_NCy.SelectedItem)

        ' The check box means "not single", so its value is inverted before storing.
        aRow2("is_single") = Not CBool(chkCOL_isNotSingle.Checked)
        aRow2("f1") = CDbl(cboCOL_Fi1.SelectedItem)
        aRow2("sh1") = 0
        aRow2("f2") = CDbl(cboCOL_Fi2.SelectedItem)
        aRow2("sh2") = 0
        aRow2("f3") = CDbl(cboCOL_Fi3.SelectedItem)
        aRow2("a3") = CDbl(txtCOL_A3.Text)
        aRow2("sh3") = 0

        molSYS_VAR2.Data_Column_Table.Rows.Add(aRow2)

        Relist_Column_List()
        Get_Data()
    End Sub

    ''' <summary>
    ''' Overwrites the column row at the list's selected index with the form's fields; shape and the
    ''' sh values keep their earlier values. List position must match the table's row position.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim idx2 As Integer = lstCOL_col.SelectedIndex
        If idx2 < 0 Then Exit Sub

        Dim aRow2 As DataRow = molSYS_VAR2.Data_Column_Table.Rows.Item(idx2)

        aRow2("cx") = CDbl(txtCOL_Cx.Text)
        aRow2("cy") = CDbl(txtCOL_Cy.Text)
        aRow2("x") = CDbl(txtCOL_X.Text)
        aRow2("y") = CDbl(txtCOL_Y.Text)
        aRow2("ncx") = CDbl(cboCOL_NCx.SelectedItem)
        aRow2("ncy") = CDbl(cboCOL_NCy.SelectedItem)

        aRow2("is_single") = Not CBool(chkCOL_isNotSingle.Checked)
        aRow2("f1") = CDbl(cboCOL_Fi1.SelectedItem)
        aRow2("f2") = CDbl(cboCOL_Fi2.SelectedItem)
        aRow2("f3") = CDbl(cboCOL_Fi3.SelectedItem)
        aRow2("a3") = CDbl(txtCOL_A3.Text)

        Relist_Column_List()
        Get_Data()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Dim idx2 As Integer = lstCOL_col.SelectedIndex
        If idx2 < 0 Then Exit Sub

        Dim aRow2 As DataRow = molSYS_VAR2.Data_Column_Table.Rows.Item(idx2)
        ' DataRow.Delete marks the row deleted, or removes it outright if it was added since the
        ' last AcceptChanges; the list is rebuilt afterwards.
        aRow2.Delete()

        Relist_Column_List()
        Get_Data()
    End Sub

    ''' <summary>
    ''' Picks the cap's left and bottom edges and two opposite column corners, then fills in the
    ''' column size and its centre offset from the cap centre. Example: cap edges X=0, Y=0,
    ''' Lx=Ly=2000 and corners (800,900) and (1200,1300) give a 400 by 400 column with offset
    ''' 1000-1000 = 0 in X and 1100-1000 = 100 in Y.
    ''' </summary>
    Private Sub Button17_Click(sender As Object, e As EventArgs) Handles Button17.Click
        Me.Hide()
        SYS_GET_OUT2 = False

        Dim ptCoso1 As Point3d = Get_Point2("\nChọn cạnh bên trái của đài cọc: ")
        If SYS_GET_OUT2 = True Then GoTo exit_

        Dim ptCoso2 As Point3d = Get_Point2("\nChọn cạnh bên dưới của đài cọc ")
        If SYS_GET_OUT2 = True Then GoTo exit_

        Dim ptCoso3 As Point3d = Get_Point2("\nChọn cạnh bên trái và phía dưới của Cột: ")
        If SYS_GET_OUT2 = True Then GoTo exit_

        Dim ptCoso4 As Point3d = Get_Point2("\nChọn cạnh bên phải và phía trên của Cột: ")
        If SYS_GET_OUT2 = True Then GoTo exit_

        Dim vsCoso_x As Integer
        Dim vsCoso_y As Integer

        vsCoso_x = CDbl(txtGEO_Lx.Text)
        vsCoso_y = CDbl(txtGEO_Ly.Text)
        ' Kích thước cột

        txtCOL_Cx.Text = Math.Round(Math.Abs(ptCoso3.X - ptCoso4.X))
        ' Abs makes the size independent of which corner is picked first.
        txtCOL_Cy.Text = Math.Round(Math.Abs(ptCoso3.Y - ptCoso4.Y))

        txtCOL_X.Text = Math.Round(((ptCoso3.X / 2 + ptCoso4.X / 2) - ptCoso1.X - vsCoso_x / 2))
        txtCOL_Y.Text = Math.Round(((ptCoso3.Y / 2 + ptCoso4.Y / 2) - ptCoso2.Y - vsCoso_y / 2))

        Get_Data()
exit_:
        Me.Show()
    End Sub

    ''' <summary>
    ''' Ctrl+S and Ctrl+O on the form run the toolstrip save and open handlers; the comparison binds
    ''' before And, so each test is Control combined with the key check.
    ''' </summary>
    Private Sub ain_MongDon_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.Control And e.KeyCode = Keys.S Then ts_Save_Click(sender, e)
        If e.Control And e.KeyCode = Keys.O Then ts_Open_Click(sender, e)

    End Sub

    ''' <summary>
    ''' Clears all pile rows and refreshes through Get_Data.
    ''' </summary>
    Private Sub Button18_Click(sender As Object, e As EventArgs) Handles Button18.Click
        dataPILE_Pile.Rows.Clear()
        Get_Data()

    End Sub

    ''' <summary>
    ''' The form is closed before the command is queued; the trailing space in the string acts as
    ''' Enter on the command line.
    ''' </summary>
    Private Sub bTKL_cad_Click(sender As Object, e As EventArgs) Handles bTKL_cad.Click
        Me.Close()
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        doc.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
    End Sub

#Region "TOOLSTRIP--------------------------------------------------------------------------------"


    ''' <summary>
    ''' Fills the quick settings dialog with the two pile section types, selects the first one and
    ''' the second entry of the row and column lists, then shows the dialog modally.
    ''' </summary>
    Private Sub ts_New_Click(sender As Object, e As EventArgs) Handles ts_New.Click
        With frmQuick_Setting1
            .cboPILE_Section_Type.Items.Clear()
            .cboPILE_Section_Type.Items.Add("Cọc vuông")
            .cboPILE_Section_Type.Items.Add("Cọc tròn")
            .cboPILE_Section_Type.SelectedIndex = 0

            .cboPile_Rows.SelectedIndex = 1
            .cboPile_Cols.SelectedIndex = 1

            .ShowDialog()
        End With

    End Sub

    Private Sub ts_Open_Click(sender As Object, e As EventArgs) Handles ts_Open.Click
        Project_Open2()
    End Sub

    Private Sub ts_Save_Click(sender As Object, e As EventArgs) Handles ts_Save.Click
        Project_Save_As()
    End Sub


    ''' <summary>
    ''' Each link button opens a browser on an address held in Module_vallavan.
    ''' </summary>
    Private Sub tsb_zalo_Click(sender As Object, e As EventArgs) Handles tsb_zalo.Click
        OpenBrowser(Module_vallavan.link_ZL)
    End Sub

    Private Sub tsb_facebook_Click(sender As Object, e As EventArgs) Handles tsb_facebook.Click
        OpenBrowser(Module_vallavan.link_FB)
    End Sub

    Private Sub tsb_youtube_Click(sender As Object, e As EventArgs) Handles tsb_youtube.Click
        OpenBrowser(Module_vallavan.link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As Object, e As EventArgs) Handles tsb_web.Click
        OpenBrowser(Module_vallavan.link_WB)

    End Sub

    Private Sub TS_sl_excel_Click(sender As Object, e As EventArgs)
        OpenBrowser(Module_vallavan.link_htsale)
    End Sub

    ''' <summary>
    ''' The link is marked visited before it is opened, so it shows in the visited colour.
    ''' </summary>
    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        tsb_link_video.LinkVisited = True
        OpenBrowser(Module_vallavan.link_VMC)
    End Sub

    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        View_AutoCAD()
    End Sub

#End Region

    ''' <summary>
    ''' Picks an insertion point, draws the foundation plan there and calls File_Save_Temp; the form
    ''' is shown again only when the pick is cancelled.
    ''' </summary>
    Private Sub btn_vemong_Click(sender As Object, e As EventArgs) Handles btn_vemong.Click
        Me.Hide()

        Dim pnt0 As Point3d = Get_Point2("\nChọn điểm đặt mặt bằng móng cọc: ")
        If SYS_GET_OUT2 = True Then
            Me.Show()
            Exit Sub
        End If

        Draw_MB_Mong(pnt0.X, pnt0.Y)


        File_Save_Temp()


    End Sub

    ''' <summary>
    ''' Draws the plan at origin (Xo, Yo). The border comes first, using the first pile cap row's
    ''' is_x_section flag, then the label text 300 units up and right of the origin, then piles and
    ''' columns through HelpPFD from the same origin. The pile cap table needs at least one row.
    ''' </summary>
    Public Sub Draw_MB_Mong(Xo As Decimal, Yo As Decimal)

        Dim isX As Boolean = CBool(molSYS_VAR2.Data_Pilecap_Table.Rows.Item(0)("is_x_section"))

        Draw_Plan_Border1(Xo, Yo, isX)

        ' Text height comes from tHtextMB, read by Maths.CDouble with 100 as its second argument.
        Dim cao_chu As Double = Maths.CDouble(tHtextMB.Text, 100)

        Dim la_chu_gi As String = CStr(molSYS_VAR2.Data_Pilecap_Table.Rows.Item(0)("label"))

        Add_Text_M_BIGText_with_Layer_WFactor2(Xo + 300, Yo + 300, la_chu_gi, LA_TEXT, cao_chu, New Object() {"MONGCOC_VALLAVAN.TEXT", la_chu_gi, LA_TEXT})

        HelpPFD.Draw_Plan_Pile(Xo, Yo)
        HelpPFD.Draw_Plan_Column2(Xo, Yo)
    End Sub


End Class

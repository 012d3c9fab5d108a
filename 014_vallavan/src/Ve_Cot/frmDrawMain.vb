' Collects the drawing options for a column elevation from a WinForms dialog, stores them in
' shared SYS_ settings and signals the active AutoCAD drawing. Load fills the controls from the
' Regs store, and FormClosing writes them back, so values persist between sessions. btn_Ve_Click
' reads the controls, validates the scale, sets the globals and closes the dialog with OK. The
' rest handles dragging the form by Panel1, refilling page sizes from a config dialog, opening
' external links and enlarging icons on hover.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Imports DB = Autodesk.AutoCAD.DatabaseServices
Imports System.Data.OleDb.OleDbConnection
Imports System.Data.OleDb
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Ve_Cot
Public Class frmDrawMain
    ''' <summary>
    ''' Read in Load, so a caller must set it before the form is shown; when True the draw handler
    ''' runs at once, as if the button had been pressed.
    ''' </summary>
    Public QuickDrawing As Boolean = False
    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        ' Both group boxes share one screen position, and Form_Control shows only one of them at a
        ' time.
        grpTiLeVe.Location = grpPageSize.Location
        '==================================================
        Me.radKTH_Thong_Thuong.Checked = True

        '------------------
        radKTH_Nha_Dan.Checked = Not radKTH_Thong_Thuong.Checked
        ' Regs returns text such as "True", and assigning it to Checked relies on VB's implicit
        ' string-to-Boolean conversion; the default makes a first run start with the column-foot
        ' option.
        radVTNT_Chan_Cot.Checked = Regs.Get("ByDemands\NT\TKC", Me.radVTNT_Chan_Cot.Name, True.ToString(), Nothing)
        radVTNT_Giua_Cot.Checked = Not radVTNT_Chan_Cot.Checked
        cbNoiThepSole.Checked = Regs.Get("ByDemands\NT\TKC", Me.cbNoiThepSole.Name, True.ToString(), Nothing)

        '------------------
        Me.txtTiLeVeMatDung.Text = Regs.Get("ByDemands\NT\TKC", txtTiLeVeMatDung.Name, 50.0, Nothing)
        Me.txtKhoangNoiThep.Text = Regs.Get("ByDemands\NT\TKC", txtKhoangNoiThep.Name, 30, Nothing)

        ' These three text boxes are stored and restored here but never read by the draw handler.
        Me.aDauCot.Text = Regs.Get("ByDemands\NT\TKC", aDauCot.Name, 100, Nothing)
        Me.aGiuaCot.Text = Regs.Get("ByDemands\NT\TKC", aGiuaCot.Name, 200, Nothing)
        Me.aBoSung.Text = Regs.Get("ByDemands\NT\TKC", aBoSung.Name, 400, Nothing)

        '=====================
        If QuickDrawing Then btn_Ve_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Each control's Name is its storage key, so renaming a control loses its saved value. The
    ''' ordinary-mode button is saved here, but Load always resets it to checked.
    ''' </summary>
    Private Sub frmDrawMain_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Regs.Set("ByDemands\NT\TKC", Me.radKTH_Thong_Thuong.Name, radKTH_Thong_Thuong.Checked.ToString(), Nothing)
        '------------------
        Regs.Set("ByDemands\NT\TKC", Me.radVTNT_Chan_Cot.Name, radVTNT_Chan_Cot.Checked.ToString(), Nothing)
        Regs.Set("ByDemands\NT\TKC", Me.cbNoiThepSole.Name, cbNoiThepSole.Checked.ToString(), Nothing)

        '--------------------
        If Val(txtTiLeVeMatDung.Text) > 0.00001 Then Regs.Set("ByDemands\NT\TKC", txtTiLeVeMatDung.Name, txtTiLeVeMatDung.Text, Nothing)
        '--------------------
        Regs.Set("ByDemands\NT\TKC", txtKhoangNoiThep.Name, txtKhoangNoiThep.Text, Nothing)

        '-------------------------
        Regs.Set("ByDemands\NT\TKC", aDauCot.Name, aDauCot.Text, Nothing)
        Regs.Set("ByDemands\NT\TKC", aGiuaCot.Name, aGiuaCot.Text, Nothing)
        Regs.Set("ByDemands\NT\TKC", aBoSung.Name, aBoSung.Text, Nothing)
    End Sub

    ''' <summary>
    ''' Runs whenever either display-mode radio button changes. The three assignments after the If
    ''' decide what finally stays visible.
    ''' </summary>
    Sub Form_Control()
        If Me.radKTH_Nha_Dan.Checked Then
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
    Private Sub butPageSize_Setup_Click(sender As Object, e As EventArgs) Handles butPageSize_Setup.Click

        ' Exit Sub inside Using still disposes the dialog; on Cancel the combo box below is not
        ' rebuilt.
        Using frmPage As New frmConfig_PageSize
        With frmPage
            .lstPageSize.Items.Clear()
            ' The page-size table is 1-based, from 1 to SYS_Config_Page_Num.
            For idx As Integer = 1 To SYS_Config_Page_Num
                .lstPageSize.Items.Add(SYS_Config_Page_Size(idx).A_Label.Trim)
            Next
            .lstPageSize.SelectedIndex = 0

            If .ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        End With
        End Using
        '========================================
        '------------------------------
        cboPageSize.Items.Clear()

        For idx As Integer = 1 To SYS_Config_Page_Num
            cboPageSize.Items.Add(SYS_Config_Page_Size(idx).A_Label.Trim)
        Next
        ' Selecting the first entry makes the page ID sent by the draw handler default to 1.
        cboPageSize.SelectedIndex = 0
    End Sub


    Private Sub radKTH_Nha_Dan_CheckedChanged(sender As Object, e As EventArgs) Handles radKTH_Nha_Dan.CheckedChanged
        Form_Control()
    End Sub

    Private Sub radKTH_Thong_Thong_CheckedChanged(sender As Object, e As EventArgs) Handles radKTH_Thong_Thuong.CheckedChanged
        Form_Control()
    End Sub

    Private Sub btn_Ve_Click(sender As Object, e As EventArgs) Handles btn_Ve.Click

        Dim OK As Boolean = True
        If OK Then
            ' Adds one to turn the 0-based combo index back into the 1-based table index, so the
            ' second entry gives ID 2.
            SYS_Page_Size_ID = cboPageSize.SelectedIndex + 1 : 
            '______________________________________________
            If radKTH_Thong_Thuong.Checked Then
                SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.ThongThuong : 
            Else
                SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.NhaDan
            End If

            ' This assignment replaces the one chosen just above, so the mode sent on is
            ' CombineBoth whichever button is checked.
            SYS_Kieu_The_Hien_Mat_Dung = TheHienMatDung.CombineBoth
            If radVTNT_Giua_Cot.Checked Then SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.GiuaCot Else SYS_Vi_Tri_Noi_Thep = ViTriNoiThep.ChanCot

            SYS_Ti_Le_Mat_Dung = Val(txtTiLeVeMatDung.Text)

            ' The positive-scale check applies only when the house mode is selected; in the other
            ' mode a zero scale passes through.
            If SYS_Ti_Le_Mat_Dung <= 0 And radKTH_Nha_Dan.Checked Then
                MsgBox("Tỉ lệ vẽ mặt đứng phải > 0", vbInformation, "Thông báo!") : 
                txtTiLeVeMatDung.SelectAll() : 
                Me.txtTiLeVeMatDung.Focus() : 
                Exit Sub
            End If
            '------------------------
            SYS_Chieu_Dai_Noi_Thep = If(Val(txtKhoangNoiThep.Text) < 1, 30, Val(Me.txtKhoangNoiThep.Text))
            '-----------------------------------------
            SYS_DESIGN_Stirrup_A_Sub = If(Val(aBoSung.Text) < 100, 400, Val(aBoSung.Text))

            ' On a modally shown form, setting DialogResult closes it once this handler returns,
            ' so the caller can read the SYS_ values.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK : 

            '-------------------------------------------
            Dim ed As Editor : ed = DocumentManager.MdiActiveDocument.Editor : 
            Dim str As String = "SYS_SAY_HELLO2"

            ' Writes a fixed marker string to the active document's command line.
            ed.WriteMessage(vbLf & str)

        Else
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub

    ''' <summary>
    ''' Drag state: dragCursor and dragForm record the cursor and form positions at MouseDown, and
    ''' MouseMove offsets from them.
    ''' </summary>
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point

    Private Sub Panel1_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseUp
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseMove
        Dim x As Integer = SystemInformation.VirtualScreen.Right
        Dim y As Integer = SystemInformation.VirtualScreen.Bottom
        If drag Then
            ' The new location is the starting form position plus the cursor's movement. A press
            ' at (100,100) with the form at (50,50), then a move to (130,90), gives (80,40).
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim newLocation As Point = System.Drawing.Point.Add(dragForm, New Size(dif))

            ' The clamp keeps the form within the virtual screen, which can start left of or
            ' above the primary monitor.
            If newLocation.X < SystemInformation.VirtualScreen.Left Then
                newLocation.X = SystemInformation.VirtualScreen.Left
            End If
            If newLocation.Y < SystemInformation.VirtualScreen.Top Then
                newLocation.Y = SystemInformation.VirtualScreen.Top
            End If

            ' Right and bottom use the form size so its far edge stays inside. With Right = 1920
            ' and Width = 400, an X of 1700 becomes 1520.
            If newLocation.X + Me.Width > x Then 'Monitoring width of Form
                newLocation.X = x - Me.Width
            End If
            If newLocation.Y + Me.Height > y Then 'Monitoring height
                newLocation.Y = y - Me.Height
            End If

            Me.Location = newLocation
        End If
    End Sub

    ''' <summary>
    ''' Panel1 acts as a title bar for moving the form.
    ''' </summary>
    Private Sub Panel1_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Panel1.MouseDown
        drag = True
        dragCursor = Cursor.Position
        dragForm = Me.Location
    End Sub

    ''' <summary>
    ''' No Handles clause, so this runs only if wired up elsewhere; the same holds for
    ''' btnDong_Click.
    ''' </summary>
    Private Sub btnThuNho_Click(sender As System.Object, e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(sender As System.Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub LinkLabel111_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        Me.LinkLabel111.LinkVisited = True
        ' Marks the link visited, then hands the fixed address to the shell to open.
        System.Diagnostics.Process.Start("https://www.youtube.com/watch?v=VIDEO_ID_PLACEHOLDER")

    End Sub

    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Each picture opens its address from a shared link_ variable through the shell.
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub


    ''' <summary>
    ''' One field serves all four icons, which works because MouseLeave on one picture comes before
    ''' MouseEnter on the next.
    ''' </summary>
    Private initialSize As Size
    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size 'Save the initial size.
        ' Grows the icon by 10% in each direction, so 50x40 becomes 55x44; MouseLeave restores the
        ' saved size.
        pic_vallaVan.Size += New Size(CInt(pic_vallaVan.Width * 0.1), CInt(pic_vallaVan.Height * 0.1))
    End Sub

    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub

    '
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size 'Save the initial size.
        pic_zalo.Size += New Size(CInt(pic_zalo.Width * 0.1), CInt(pic_zalo.Height * 0.1))
    End Sub

    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub

    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size 'Save the initial size.
        pic_youtube.Size += New Size(CInt(pic_youtube.Width * 0.1), CInt(pic_youtube.Height * 0.1))
    End Sub

    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub

    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size 'Save the initial size.
        Pic_facebook.Size += New Size(CInt(Pic_facebook.Width * 0.1), CInt(Pic_facebook.Height * 0.1))
    End Sub

    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub

End Class
End Namespace

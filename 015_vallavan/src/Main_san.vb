' Main_san is a WinForms dialog hosted in AutoCAD that collects slab-reinforcement settings,
' stores them, and starts AutoCAD commands that draw the bars. The work-log values go to a
' fixed-length random-access record file, and the bar mark goes to the VB settings store. Most
' buttons hide the form and queue a command with SendStringToExecute. The queued command methods
' reload the saved work log instead of reading the form, so the form must save before it sends the
' command. State is shared through module-level SYS_ variables such as SYS_Work_Log, SYS_BAR_TYPE,
' SYS_Draw_Scale_SAN_SAN and SYS_VeTheoPalette, and the bar type number selects both the preview
' image and the DRAW_ routine that runs.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Microsoft.Win32
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.sxBasic
Imports System
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports vallavan.MIVELIA_Clone
Imports vallavan.Mat_Bang_Dam

Public Class Main_san

    ''' <summary>
    ''' drag is True only between MouseDown and MouseUp on the panel. dragCursor and dragForm hold
    ''' the cursor and form positions at the moment of the press, so MouseMove can move the form by
    ''' exactly the distance the cursor has travelled since then.
    ''' </summary>
    Dim drag As Boolean = False
    Dim dragCursor As Point
    Dim dragForm As Point

    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = False
    End Sub
    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim screenWidth As Integer = Windows.Forms.SystemInformation.VirtualScreen.Width
        Dim screenheight As Integer = Windows.Forms.SystemInformation.VirtualScreen.Height
        Dim screenLeft As Integer = Windows.Forms.SystemInformation.VirtualScreen.Left
        Dim screenTop As Integer = Windows.Forms.SystemInformation.VirtualScreen.Top
        If drag Then
            ' The offset is the current cursor position minus the cursor position at press, added
            ' to the form position at press. For example, if the press was at (100,100) with the
            ' form at (300,200) and the cursor is now at (130,90), then dif is (30,-10) and the
            ' form moves to (330,190).
            Dim dif As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim DRAW_LOAD_PLIDE_LOADts As Point = Point.Add(dragForm, New Size(dif))
            ' The new location is clamped so the whole form stays inside the virtual screen. For
            ' example, width 1920 starting at 0 with a 545-wide form caps X at 1375.
            If DRAW_LOAD_PLIDE_LOADts.X < screenLeft Then DRAW_LOAD_PLIDE_LOADts.X = screenLeft
            If DRAW_LOAD_PLIDE_LOADts.Y < screenTop Then DRAW_LOAD_PLIDE_LOADts.Y = screenTop
            If DRAW_LOAD_PLIDE_LOADts.X + Me.Width > screenLeft + screenWidth Then
                DRAW_LOAD_PLIDE_LOADts.X = screenLeft + screenWidth - Me.Width
            End If
            If DRAW_LOAD_PLIDE_LOADts.Y + Me.Height > screenTop + screenheight Then
                DRAW_LOAD_PLIDE_LOADts.Y = screenTop + screenheight - Me.Height
            End If
            Me.Location = DRAW_LOAD_PLIDE_LOADts
        End If
    End Sub
    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        drag = True                         'Allow Form Dragging
        dragCursor = Cursor.Position        'Set Cursor Position
        dragForm = Me.Location        'Set Form Position
    End Sub
    Private Sub btnThuNho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub
    Private Sub btnDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The form is hidden before the command is queued. SendStringToExecute runs the command only
    ''' after this handler returns and AutoCAD is idle, and the trailing space in the string acts as
    ''' Enter. Buttons 6, 8, 1 and 5 follow the same pattern with other command names.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Hide()
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("MCS_SXCAD ", True, False, False)
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.Hide()
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("CLT_SXCAD ", True, False, False)
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Me.Hide()
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("CT1_SXCAD ", True, False, False)
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("CDS_SXCAD ", True, False, False)
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' A failed licence check shows the activation dialog modally and returns with this form
        ' still open. Otherwise the list is built from the TenCK and SoluongCK text of the
        ' taodamwpf window, the table is drawn only when the list has at least one item, and this
        ' form is closed.
        Dim activeForm As New Active_main
        If activeForm.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(activeForm)
            Return
        End If
        Me.Hide()
        Dim aItem As List(Of Mat_Bang_Dam.CauKienInfor) = Mat_Bang_Dam.TongHopBlockSteels.TongHopThanhThep(Mat_Bang_Dam.MyCommands.taodamwpf.TenCK.Text, Mat_Bang_Dam.MyCommands.taodamwpf.SoluongCK.Text)
        If aItem.Any Then
            Mat_Bang_Dam.TongHopBlockSteels.DrawTable(aItem)
        End If
        Me.Close()
    End Sub
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Hide()
        Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        acDoc.SendStringToExecute("STS_SXCAD ", True, False, False)
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' The text height is stored and the configuration saved before any input is checked, so
        ' these two steps happen even when validation fails below.
        SYS_Config_SAN.A_TextHeight = Val(txtCaoText.Text)
        CONFIG_Save()
        Using EDs.DOC.LockDocument
            Call Khoi_Tao_sxcad()
            Tbls.InitContents()
            With txtTyLeBanVe
                ' Val returns 0 for empty or non-numeric text, so "abc" fails this check just like
                ' 0 or a negative number. On failure the field is selected, focus returns to it,
                ' and the handler exits while the form stays visible. Leaving the Using block also
                ' releases the document lock.
                If Val(.Text) <= 0 Then
                    MsgBox("Giá trị nhập không hợp lệ!", MsgBoxStyle.Information, "Thông báo !")
                    .SelectAll()
                    .Focus()
                    Return
                End If
            End With
            With txtBar_Fi
                If Val(.Text) <= 0 Then
                    MsgBox("Giá trị nhập không hợp lệ!", MsgBoxStyle.Information, "Thông báo !")
                    .SelectAll()
                    .Focus()
                    Return
                End If
            End With
            With txtBar_A
                If Val(.Text) <= 0 Then
                    MsgBox("Giá trị nhập không hợp lệ!", MsgBoxStyle.Information, "Thông báo !")
                    .SelectAll()
                    .Focus()
                    Return
                End If
            End With
            Me.Hide()
            ' SYS_GET_OUT_SAN is the flag the point-picking steps use to report an aborted pick.
            ' The dimension style for the current drawing scale is created only when that flag is
            ' clear.
            If SYS_GET_OUT_SAN = False Then
                Call Create_Dim_Style_SAN(SYS_Draw_Scale_SAN_SAN)
            End If
            ' This save must come before the command is queued, because vethepsan_sxcad reads its
            ' scale, bar type and direction from the saved work log in Work_Log_Load1, not from
            ' these controls.
            Call Work_Log_Save1()
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")
            SoHieuThep.Text = GetSetting(appName:="SXCAD.MBD",
                      section:=Me.GetType.Name,
                       key:=SoHieuThep.Name,
                       [default]:="")
            ' Clearing SYS_VeTheoPalette makes the drawing command reload CONFIG, take the bar
            ' type from the work log, and read and write the bar mark under this form's settings
            ' section instead of the ThepSan section.
            SYS_VeTheoPalette = False
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            acDoc.SendStringToExecute("vethepsan_sxcad ", True, False, False)
        End Using
    End Sub
    Private Sub Main_san_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Work_Log_Load1()
    End Sub
    Private Sub Main_san_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub
    Private Sub txtTyLeBanVe_TextChanged(sender As Object, e As EventArgs) Handles txtTyLeBanVe.TextChanged
        Try
            ' Val does not throw on bad text, so non-numeric input sets the scale to 0.
            ' Work_Log_Load1 also updates the scale through this handler whenever it assigns
            ' txtTyLeBanVe.Text.
            SYS_Draw_Scale_SAN_SAN = Val(txtTyLeBanVe.Text)
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Sub
    Private Sub txtL1_TextChanged(sender As Object, e As EventArgs) Handles txtL1.TextChanged
        ' L3 copies L1 on every edit of L1, but L3 can still be edited afterwards. Work_Log_Load1
        ' relies on this order by assigning L3 after L1.
        txtL3.Text = txtL1.Text
    End Sub
    Private Sub picType1_Click(sender As Object, e As EventArgs) Handles picType1.Click
        ' Each bar-type picture sets SYS_BAR_TYPE and the preview image. The L1/L3 inputs and
        ' labels are shown only for the hat-shaped types (5, 6, 7, 8) and hidden for the straight
        ' and hooked types.
        SYS_BAR_TYPE = 1
        picBarType.Image = My.Resources.Thep_Duoi_Moc
        txtL1.Visible = False
        txtL3.Visible = False
        lblL.Visible = False
        lblL1.Visible = False
        lblL3.Visible = False
    End Sub
    Private Sub picType5_Click(sender As Object, e As EventArgs) Handles picType5.Click
        SYS_BAR_TYPE = 5
        picBarType.Image = My.Resources.Thep_Duoi_Mu
        txtL1.Visible = True
        txtL3.Visible = True
        lblL.Visible = True
        lblL1.Visible = True
        lblL3.Visible = True
    End Sub
    Private Sub picType7_Click(sender As Object, e As EventArgs) Handles picType7.Click
        SYS_BAR_TYPE = 7
        picBarType.Image = My.Resources.Thep_Tren_Mu_Loai_2
        txtL1.Visible = True
        txtL3.Visible = True
        lblL.Visible = True
        lblL1.Visible = True
        lblL3.Visible = True
    End Sub
    Private Sub picType8_Click(sender As Object, e As EventArgs) Handles picType8.Click
        SYS_BAR_TYPE = 8
        picBarType.Image = My.Resources.Thep_Tren_Mu_Loai_3
        txtL1.Visible = True
        txtL3.Visible = True
        lblL.Visible = True
        lblL1.Visible = True
        lblL3.Visible = True
    End Sub
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ' This picture assigns type 7 just as picType7 does, and only the preview image differs.
        ' Both therefore take the same P5/P6 and dialog path and the same DRAW_ case in the
        ' drawing command.
        SYS_BAR_TYPE = 7
        picBarType.Image = My.Resources.thep_tren_bien
        txtL1.Visible = True
        txtL3.Visible = True
        lblL.Visible = True
        lblL1.Visible = True
        lblL3.Visible = True
    End Sub
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        SYS_BAR_TYPE = 2
        picBarType.Image = My.Resources.thep_duoi_thang
        txtL1.Visible = False
        txtL3.Visible = False
        lblL.Visible = False
        lblL1.Visible = False
        lblL3.Visible = False
    End Sub
    ''' <summary>
    ''' Restores the preview image and L1/L3 visibility for types 3, 4, 6 and 9 after a reload. For
    ''' any other value the image and visibility are left as they were.
    ''' </summary>
    Sub Set_Pic_Bar_Type1()
        Select Case SYS_BAR_TYPE
            Case 3
                picBarType.Image = My.Resources.Thep_Duoi_Thang_Loai_2
                txtL1.Visible = False
                txtL3.Visible = False
                lblL.Visible = False
                lblL1.Visible = False
                lblL3.Visible = False
            Case 4
                picBarType.Image = My.Resources.Thep_Duoi_Thang_Loai_3
                txtL1.Visible = False
                txtL3.Visible = False
                lblL.Visible = False
                lblL1.Visible = False
                lblL3.Visible = False
            Case 6
                picBarType.Image = My.Resources.Thep_Tren_Mu_Loai_1
                txtL1.Visible = True
                txtL3.Visible = True
                lblL.Visible = True
                lblL1.Visible = True
                lblL3.Visible = True
            Case 9
                picBarType.Image = My.Resources.Thep_Tren_Thang
                txtL1.Visible = False
                txtL3.Visible = False
                lblL.Visible = False
                lblL1.Visible = False
                lblL3.Visible = False
        End Select
    End Sub
    ''' <summary>
    ''' Copies the form fields into SYS_Work_Log and writes it as record 1 of the random-access file
    ''' Data\csd3.arx under the application path. The direction is 1 for X, 2 for Y and 3 for the
    ''' other option; if no option is checked, the previous G_PHUONG value is kept.
    ''' </summary>
    Public Sub Work_Log_Save1()
        SYS_Config_SAN.A_TextHeight = txtCaoText.Text
        SYS_Work_Log.A_Draw_Scale_SAN = txtTyLeBanVe.Text
        SYS_Work_Log.B_FI = Val(txtBar_Fi.Text)
        SYS_Work_Log.C_A = txtBar_A.Text
        SYS_Work_Log.D_BarType = SYS_BAR_TYPE
        SYS_Work_Log.E_L1 = txtL1.Text
        SYS_Work_Log.F_L3 = txtL3.Text
        If optPhuongX.Checked = True Then SYS_Work_Log.G_PHUONG = 1
        If optPhuongY.Checked = True Then SYS_Work_Log.G_PHUONG = 2
        If optPhuongKhac.Checked = True Then SYS_Work_Log.G_PHUONG = 3
        'Lưu 
        Try
            Dim ts As String
            ts = Return_App_Path_SAN() & "Data\csd3.arx"
            ' The old file is deleted first so the rewritten file holds only the new record. Any
            ' I/O error in this block is swallowed, which leaves the in-memory SYS_Work_Log
            ' updated but the file unchanged.
            If IO.File.Exists(ts) Then
                IO.File.Delete(ts)
            End If
            Dim myfilenumber As Integer = FreeFile()
            ' Len(SYS_Work_Log) sets the record length to the size of the structure, so FilePut at
            ' record 1 writes exactly one record that FileGet can read back whole.
            FileOpen(myfilenumber, ts, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, , Len(SYS_Work_Log))
            FilePut(myfilenumber, SYS_Work_Log, 1)
            FileClose(myfilenumber)
        Catch ex As System.Exception
        End Try
        ' Stored as the strings "ON" or "OFF". Work_Log_Load1 treats any value other than "ON" as
        ' unchecked.
        SYS_DynProp_KhoangRai = If(cbSYS_DynProp_KhoangRai.Checked, "ON", "OFF")
    End Sub
    ''' <summary>
    ''' Reads the saved record back into SYS_Work_Log and pushes its values into the controls. If
    ''' the file is missing or unreadable, the defaults are used: scale 50, FI 8, A 150, bar type 1,
    ''' L1 and L3 of 150, and direction 1.
    ''' </summary>
    Public Sub Work_Log_Load1()

        'Đọc log làm việc
        Dim ts As String
        ts = Return_App_Path_SAN() & "Data\csd3.arx"
        Dim myfilenumber As Integer = FreeFile()
        Try
            FileOpen(myfilenumber, ts, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(SYS_Work_Log))
            ' Without a record number, FileGet reads the next record, which right after opening is
            ' record 1, the one Work_Log_Save1 writes.
            FileGet(myfilenumber, SYS_Work_Log)
        Catch ex As System.Exception
            SYS_Work_Log.A_Draw_Scale_SAN = 50
            SYS_Work_Log.B_FI = 8
            SYS_Work_Log.C_A = 150
            SYS_Work_Log.D_BarType = 1
            SYS_Work_Log.E_L1 = 150
            SYS_Work_Log.F_L3 = 150
            SYS_Work_Log.G_PHUONG = 1
        End Try
        ' This close runs on both the success path and the fallback path.
        FileClose(myfilenumber)
        ' Assigning this text fires txtTyLeBanVe_TextChanged, which also updates
        ' SYS_Draw_Scale_SAN_SAN.
        txtTyLeBanVe.Text = SYS_Work_Log.A_Draw_Scale_SAN
        txtCaoText.Text = SYS_Config_SAN.A_TextHeight
        txtBar_Fi.Text = SYS_Work_Log.B_FI
        txtBar_A.Text = SYS_Work_Log.C_A
        SYS_BAR_TYPE = SYS_Work_Log.D_BarType
        Call Set_Pic_Bar_Type1()
        ' L1 must be assigned before L3. Setting L1 copies it into L3 through txtL1_TextChanged,
        ' and the next line then replaces that copy with the stored L3 value.
        txtL1.Text = SYS_Work_Log.E_L1
        txtL3.Text = SYS_Work_Log.F_L3
        Select Case SYS_Work_Log.G_PHUONG
            Case 1
                optPhuongX.Checked = True
            Case 2
                optPhuongY.Checked = True
            Case 3
                optPhuongKhac.Checked = True
        End Select
        If SYS_DynProp_KhoangRai = "ON" Then
            cbSYS_DynProp_KhoangRai.Checked = True
        Else
            cbSYS_DynProp_KhoangRai.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Draws one bar set from picked points. P1 and P2 give the bar line and direction, P3 and P4
    ''' give the range over which bars are placed, and types 3, 4, 7 and 8 also need P5 and P6 plus
    ''' a length dialog. Any cancelled pick or dialog jumps to ketthuc, which restores the UCS and
    ''' saves the work log. Both the success path and every cancel path pass through that label.
    ''' </summary>
    <CommandMethod("vethepsan_sxcad")>
    Sub VTS_Ve_Thep_San_Ex()
        Using EDs.DOC.LockDocument
            Call Khoi_Tao_sxcad()
            If SYS_VeTheoPalette = False Then Call CONFIG_Load()
            Call Work_Log_Load1()
            SYS_Draw_Scale_SAN_SAN = SYS_Work_Log.A_Draw_Scale_SAN
            ' The dimension style name is built from the scale, so a scale of 50 gives "SDIM50".
            SYS_DIM_STYLE_SAN = "SDIM" & SYS_Draw_Scale_SAN_SAN
            If SYS_VeTheoPalette = False Then SYS_BAR_TYPE = SYS_Work_Log.D_BarType
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ' The current UCS is saved and replaced with the world system so that picked points
            ' and drawn geometry use world coordinates. It is restored at ketthuc.
            Dim cs_Old As Matrix3d = ed.CurrentUserCoordinateSystem
            ed.CurrentUserCoordinateSystem = Matrix3d.Identity
            Dim P1 As New Point3d
            Dim P2 As New Point3d
            Dim P3 As New Point3d
            Dim P4 As New Point3d
            Dim P5 As New Point3d
            Dim P6 As New Point3d
            Dim P7 As New Point3d
            Dim P8 As New Point3d
            Dim sr As Integer
            Dim st As Integer
            P1 = Get_Point_SAN("Chọn điểm P1: ")
            If SYS_GET_OUT_SAN = True Then
                GoTo ketthuc
            End If
            P2 = Get_Point_SAN_with_RLine(P1, vbLf & "Chọn điểm P2: ")
            If SYS_GET_OUT_SAN = True Then
                GoTo ketthuc
            End If
            ' The stored direction is corrected from the picked P1–P2 line. For example, with P1
            ' (0,0) and P2 (100,2000), |dx| 100 is less than |dy| 2000, so direction X (1) becomes
            ' Y (2). The second check then finds |dx| not greater than |dy| and does not switch
            ' back. Equal extents and direction 3 are left unchanged.
            If SYS_Work_Log.G_PHUONG = 1 Then
                If Math.Abs(P1.X - P2.X) < Math.Abs(P1.Y - P2.Y) Then
                    myPalette.optPhuongY.Checked = True
                    SYS_Work_Log.G_PHUONG = 2
                End If
            End If
            If SYS_Work_Log.G_PHUONG = 2 Then
                If Math.Abs(P1.X - P2.X) > Math.Abs(P1.Y - P2.Y) Then
                    myPalette.optPhuongX.Checked = True
                    SYS_Work_Log.G_PHUONG = 1
                End If
            End If

            P3 = Get_Point_SAN(vbLf & "Chọn điểm P3 (khoảng đặt thép): ")
            If SYS_GET_OUT_SAN = True Then
                GoTo ketthuc
            End If
            P4 = Get_Point_SAN_with_RLine(P3, vbLf & "Chọn điểm P4 (khoảng đặt thép): ")
            If SYS_GET_OUT_SAN = True Then
                GoTo ketthuc
            End If
            Select Case SYS_BAR_TYPE
                Case 3, 7
                    P5 = Get_Point_SAN(vbLf & "Chọn điểm P5: ")
                    If SYS_GET_OUT_SAN = True Then
                        GoTo ketthuc
                    End If
                    P6 = Get_Point_SAN_with_RLine(P5, vbLf & "Chọn điểm P6: ")
                    If SYS_GET_OUT_SAN = True Then
                        GoTo ketthuc
                    End If
                    ' The span is the larger of the two axis extents between P5 and P6, not the
                    ' diagonal. P5 (0,0) and P6 (3600,100) give 3600, and the suggested bar length
                    ' is Round_50_SAN(900).
                    Dim MyLen As Double = Math.Max(Math.Abs(P5.X - P6.X), Math.Abs(P5.Y - P6.Y))
                    With frmBar_Setting_1
                        .txtSpanLen.Text = MyLen
                        .txtBarLen.Text = Round_50_SAN(MyLen / 4)
                        If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                            ' The dialog reports its chosen value through
                            ' SYS_DIALOG_RESULT_INTEGER_1. Anything other than OK aborts the
                            ' command through ketthuc.
                            sr = SYS_DIALOG_RESULT_INTEGER_1
                        Else
                            GoTo ketthuc
                        End If
                    End With
                Case 4, 8
                    P5 = Get_Point_SAN(vbLf & "Chọn điểm P5: ")
                    If SYS_GET_OUT_SAN = True Then
                        GoTo ketthuc
                    End If
                    P6 = Get_Point_SAN_with_RLine(P5, vbLf & "Chọn điểm P6: ")
                    If SYS_GET_OUT_SAN = True Then
                        GoTo ketthuc
                    End If
                    Dim MyLen As Double = Math.Max(Math.Abs(P5.X - P6.X), Math.Abs(P5.Y - P6.Y))
                    ' The two-part dialog pre-fills both spans with the same length and the same
                    ' quarter-span suggestion. After OK, it returns two values into sr and st.
                    With frmBar_Setting_2
                        .txtSpanLen_1.Text = MyLen
                        .txtBarLen_1.Text = Round_50_SAN(MyLen / 4)
                        .txtSpanLen_2.Text = MyLen
                        .txtBarLen_2.Text = Round_50_SAN(MyLen / 4)
                        If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                            sr = SYS_DIALOG_RESULT_INTEGER_1
                            st = SYS_DIALOG_RESULT_INTEGER_2
                        Else
                            GoTo ketthuc
                        End If
                    End With
            End Select
            ' The bar mark is read from the ThepSan/tSoHieu setting when drawing from the palette.
            ' Otherwise it is read from the section named after this form type, under the
            ' SoHieuThep control's name.
            Dim MySoHieuThep As String = ""
            If SYS_VeTheoPalette Then
                MySoHieuThep = GetSetting(appName:="SXCAD.MBD",
                                       section:="ThepSan",
                                        key:="tSoHieu",
                                        [default]:="")
            Else
                MySoHieuThep = GetSetting(appName:="SXCAD.MBD",
                                      section:=Me.GetType.Name,
                                       key:=SoHieuThep.Name,
                                       [default]:="")
            End If

            ' Types 1, 2, 5, 6 and 9 receive the bar mark. Types 3, 4, 7 and 8 receive the dialog
            ' values sr and st instead, so for those types the mark is saved back unchanged.
            Select Case SYS_BAR_TYPE
                Case 1
                    DRAW_Thep_Duoi_Moc(P1, P2, P3, P4, MySoHieuThep)
                Case 2
                    DRAW_Thep_Duoi_Thang_Loai_1(P1, P2, P3, P4, MySoHieuThep)
                Case 3
                    DRAW_Thep_Duoi_Thang_Loai_2(P1, P2, P3, P4, sr)
                Case 4
                    DRAW_Thep_Duoi_Thang_Loai_3(P1, P2, P3, P4, sr, st)
                Case 5
                    DRAW_Thep_Duoi_Mu(P1, P2, P3, P4, MySoHieuThep)
                Case 6
                    DRAW_Thep_Tren_Mu_Loai_1(P1, P2, P3, P4, MySoHieuThep)
                Case 7
                    DRAW_Thep_Tren_Mu_Loai_2(P1, P2, P3, P4, sr)
                Case 8
                    DRAW_Thep_Tren_Mu_Loai_3(P1, P2, P3, P4, sr, st)
                Case 9
                    DRAW_Thep_Tren_Thang(P1, P2, P3, P4, MySoHieuThep)
            End Select
            ' The mark goes back to the palette setting and text box only when drawing from the
            ' palette and the IsNN check on thepsan holds. In every other case it goes to this
            ' form's section and SoHieuThep.
            If SYS_VeTheoPalette AndAlso sxBasic.VbLanguageExts.IsNN(Mat_Bang_Dam.MyCommands.thepsan) Then
                SaveSetting(appName:="SXCAD.MBD", section:="ThepSan", key:="tSoHieu", setting:=MySoHieuThep)
                Mat_Bang_Dam.MyCommands.thepsan.tSoHieu.Text = MySoHieuThep
            Else
                SaveSetting(appName:="SXCAD.MBD", section:=Me.GetType.Name, key:=SoHieuThep.Name, setting:=MySoHieuThep)
                SoHieuThep.Text = MySoHieuThep
            End If
' Restoring the UCS is wrapped in a Try that ignores errors, so the work log is still saved
' afterwards.
ketthuc:
            Try
                ed.CurrentUserCoordinateSystem = cs_Old
            Catch : End Try
            Call Work_Log_Save1()
        End Using
    End Sub
    ''' <summary>
    ''' Draws bars for each selected polyline region instead of picked points. For each region the
    ''' crossing lines found from a point inside it supply the span and placement lines, and bars
    ''' are drawn in X and/or Y according to the stored checkboxes. Each drawn direction advances
    ''' the bar mark by one through Maths.Increase. An empty selection exits before any settings are
    ''' read.
    ''' </summary>
    <CommandMethod("vethepsans_sxcad")>
    Sub VTS_Ve_Thep_San_select_Ex1()
        Using EDs.DOC.LockDocument
            Call Khoi_Tao_sxcad()
            CONFIG_Load()
            Call Work_Log_Load1()
            SYS_Draw_Scale_SAN_SAN = SYS_Work_Log.A_Draw_Scale_SAN
            SYS_DIM_STYLE_SAN = "SDIM" & SYS_Draw_Scale_SAN_SAN
            SYS_BAR_TYPE = SYS_Work_Log.D_BarType
            Dim kq As List(Of ObjectId) = Mat_Bang_Dam.EDs.Select(Curs.Editor, 0, "*polyline")
            If kq.Count = 0 Then Exit Sub
            Dim Hieuoome As String = Me.GetType.Name
            ' The stored value is converted to Boolean, and the checkbox's current state is the
            ' default when no value is stored.
            Dim rai As Boolean = GetSetting("SXCAD.MBD", Hieuoome, RaiThepPlineXeo.Name, RaiThepPlineXeo.Checked)
            Dim lpc As New List(Of ObjectId), lpr As New List(Of Curve)
            If rai Then
                Curs.Editor.WriteMessage(vbLf & "Chọn các ô thủng cần trừ - Polyline kín, Circle hoặc Ellipse (Enter nếu không có):")
                lpc = Mat_Bang_Dam.EDs.Select(Curs.Editor, 0, "*polyline,circle,ellipse")
                ' Openings are cloned as curves only when any were picked. Otherwise lpr stays an
                ' empty list for the distribution calls.
                If lpc.Count > 0 Then lpr = MIVELIA.Clone(Of Curve)(lpc)
            End If
            Dim MySoHieuThep As String = ""
            If SYS_VeTheoPalette Then
                MySoHieuThep = GetSetting(appName:="SXCAD.MBD",
                                       section:="ThepSan",
                                        key:="tSoHieu",
                                        [default]:="")
            Else
                MySoHieuThep = GetSetting(appName:="SXCAD.MBD",
                                  section:=Me.GetType.Name,
                                   key:=SoHieuThep.Name,
                                   [default]:="")
            End If
            ' Ids picked as openings are excluded, so a closed polyline chosen in both selections
            ' is treated only as a hole. The remaining ids are cloned before their geometry is
            ' read.
            For Each obj As Curve In MIVELIA.Clone(Of Curve)((From x In kq Where Not lpc.Contains(x)).ToList)
                Dim o As Double = obj.Bounds.Value.Height
                ' Regions whose bounding-box height is under 500 drawing units are skipped. For
                ' example, a 3000 by 400 strip draws nothing.
                If o < 500 Then
                    Continue For
                End If
                ' The probe point is the box centre offset by a quarter of the width and a quarter
                ' of the height in the negative directions. For a 6000 by 4000 box centred at
                ' (3000,2000), that gives (1500,1000).
                Dim pOutside As Point3d = obj.MiddleCenter.Move(-0.25 * obj.Bounds.Value.Width, -0.25 * o)
                Dim lsc As List(Of Curve) = GetCrossingLines(obj, pOutside)
                ' At least two crossing lines are needed, because lsc(0) and lsc(1) are used as
                ' the bar line and the placement range.
                If lsc.Count < 2 Then
                    Continue For
                End If
                Dim Hieuoome1 As String = Me.GetType.Name
                ' The checkbox states are reloaded from the settings store on every region, so
                ' these values come from storage and not from what the user currently sees on the
                ' form.
                RaiThepPlineXeo.Checked = GetSetting("SXCAD.MBD", Hieuoome1, RaiThepPlineXeo.Name, RaiThepPlineXeo.Checked)
                cVeThepX.Checked = GetSetting("SXCAD.MBD", Hieuoome1, cVeThepX.Name, cVeThepX.Checked)
                Dim PlineRai As Curve = If(RaiThepPlineXeo.Checked, obj, Nothing)
                Dim LastIdThepPhuongX As Integer = 0
                ' Phương thép theo botton - top - colum >> lsc(0) và lsc(1) tren mu thẳng thì cắt hàng ngang
                If cVeThepX.Checked Then
                    Dim P1 As Point3d = lsc(1).StartPoint
                    Dim P2 As Point3d = lsc(1).EndPoint
                    Dim P3 As Point3d = lsc(0).StartPoint
                    Dim P4 As Point3d = lsc(0).EndPoint
                    Dim m As ObjectId = ObjectId.Null
                    ' Only types 1, 2, 5, 6 and 9 are drawn here. For any other type m stays Null
                    ' and nothing is drawn, but the mark below is still incremented.
                    Select Case SYS_BAR_TYPE
                        Case 1
                            m = DRAW_Thep_Duoi_Moc(P1, P2, P3, P4, MySoHieuThep)
                        Case 2
                            m = DRAW_Thep_Duoi_Thang_Loai_1(P1, P2, P3, P4, MySoHieuThep)
                        Case 5
                            m = DRAW_Thep_Duoi_Mu(P1, P2, P3, P4, MySoHieuThep)
                        Case 6
                            m = DRAW_Thep_Tren_Mu_Loai_1(P1, P2, P3, P4, MySoHieuThep)
                        Case 9
                            m = DRAW_Thep_Tren_Thang(P1, P2, P3, P4, MySoHieuThep)
                    End Select
                    ' The X pass runs RaiThepPline with True and 0 and keeps the integer it
                    ' returns. That value is passed to the Y pass, so X must run before Y; when X
                    ' is off or draws nothing, Y receives 0.
                    If m.IsNull = False AndAlso RaiThepPlineXeo.Checked Then LastIdThepPhuongX = RaiThepSanMdl.RaiThepPline(m, obj, True, 0, lpr)
                    MySoHieuThep = Maths.Increase(MySoHieuThep, 1)
                End If
                ' Phương theo left - right column >>  lsc(1) và lsc(0) tren mu thẳng thì cắt hàng ngang
                cVeThepY.Checked = GetSetting("SXCAD.MBD", Hieuoome1, cVeThepY.Name, cVeThepY.Checked)
                If cVeThepY.Checked Then
                    ' The Y pass swaps the roles of the two crossing lines: lsc(0) becomes the bar
                    ' line and lsc(1) the placement range.
                    Dim P1 As Point3d = lsc(0).StartPoint
                    Dim P2 As Point3d = lsc(0).EndPoint
                    Dim P3 As Point3d = lsc(1).StartPoint
                    Dim P4 As Point3d = lsc(1).EndPoint
                    Dim m As ObjectId = ObjectId.Null
                    Select Case SYS_BAR_TYPE
                        Case 1
                            m = DRAW_Thep_Duoi_Moc(P1, P2, P3, P4, MySoHieuThep)
                        Case 2
                            m = DRAW_Thep_Duoi_Thang_Loai_1(P1, P2, P3, P4, MySoHieuThep)
                        Case 5
                            m = DRAW_Thep_Duoi_Mu(P1, P2, P3, P4, MySoHieuThep)
                        Case 6
                            m = DRAW_Thep_Tren_Mu_Loai_1(P1, P2, P3, P4, MySoHieuThep)
                        Case 9
                            m = DRAW_Thep_Tren_Thang(P1, P2, P3, P4, MySoHieuThep)
                    End Select
                    If m.IsNull = False AndAlso RaiThepPlineXeo.Checked Then Call RaiThepSanMdl.RaiThepPline(m, obj, False, LastIdThepPhuongX, lpr)
                    MySoHieuThep = Maths.Increase(MySoHieuThep, 1)
                End If
            Next
            If SYS_VeTheoPalette AndAlso sxBasic.VbLanguageExts.IsNN(Mat_Bang_Dam.MyCommands.thepsan) Then
                SaveSetting(appName:="SXCAD.MBD", section:="ThepSan", key:="tSoHieu", setting:=MySoHieuThep)
                Mat_Bang_Dam.MyCommands.thepsan.tSoHieu.Text = MySoHieuThep
            Else
                SaveSetting(appName:="SXCAD.MBD", section:=Me.GetType.Name, key:=SoHieuThep.Name, setting:=MySoHieuThep)
                SoHieuThep.Text = MySoHieuThep
            End If
            Call Work_Log_Save1()
        End Using
    End Sub
    ''' <summary>
    ''' Builds a two-point polyline on layer LA_KHAC from P1 to P2. Each end is pushed outward along
    ''' the P1→P2 angle by _Khoang_rai. With that value at 0, the cos and sin terms vanish and the
    ''' ends stay at P1 and P2.
    ''' </summary>
    Public Sub Khoang_Rai_2(ByVal P1 As Point3d, ByVal P2 As Point3d)
        Dim x_P1 As Decimal = P1.X
        Dim y_P1 As Decimal = P1.Y
        Dim x_P2 As Decimal = P2.X
        Dim y_P2 As Decimal = P2.Y
        Dim Dcs As Decimal = Math.Atan2(y_P2 - y_P1, x_P2 - x_P1)
        Dim _Khoang_rai As Decimal = 0.0
        x_P1 = x_P1 - _Khoang_rai * Math.Cos(Dcs)
        y_P1 = y_P1 - _Khoang_rai * Math.Sin(Dcs)
        x_P2 = x_P2 + _Khoang_rai * Math.Cos(Dcs)
        y_P2 = y_P2 + _Khoang_rai * Math.Sin(Dcs)
        Dim pArray As ArrayList = New ArrayList()
        pArray.Add(New Point2d(x_P1, y_P1))
        pArray.Add(New Point2d(x_P2, y_P2))
        Call Khoang_Rai1(pArray, LA_KHAC)
    End Sub
    ''' <summary>
    ''' Adds an open polyline with one vertex per Point2d in pArray, in list order, with zero bulge
    ''' and width. Every item must be a Point2d, or the cast fails. An AutoCAD runtime exception,
    ''' such as a layer name that does not exist, shows a message box and leaves the transaction
    ''' uncommitted, so no partial entity is added.
    ''' </summary>
    Public Sub Khoang_Rai1(ByVal pArray As ArrayList, ByVal LayName As String)
        Try
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = acDoc.Database
            Using acTrans As Transaction = acCurDb.TransactionManager.StartTransaction()
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead)
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace),
                                                Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                Dim objPolyline As Polyline = New Polyline()
                objPolyline.SetDatabaseDefaults()
                For i As Integer = 0 To pArray.Count - 1
                    Dim pt As Point2d = CType(pArray(i), Point2d)
                    objPolyline.AddVertexAt(i, pt, 0, 0, 0)
                Next
                objPolyline.ConstantWidth = 0
                objPolyline.Layer = LayName
                acBlkTblRec.AppendEntity(objPolyline)
                acTrans.AddNewlyCreatedDBObject(objPolyline, True)
                acTrans.Commit()
            End Using
        Catch EX As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Err Addline_SÀN", MsgBoxStyle.Exclamation, "Thông báo!")
            Exit Sub
        End Try
    End Sub

    ' Vẽ thép gia thép mũ
    <CommandMethod("CT1_SXCAD")>
    Sub Ve_Thep_Gia_Thep_Mu()
        ' Estimates the total length of the slab's extra hat bars from four picked edges and
        ' writes it as a text label at the centre of their bounding box. A cancelled pick or a
        ' zero-width box skips to the closing message.
        Call Work_Log_Load()
        Call Work_Log_Load1()
        CONFIG_Load()
        SYS_GET_OUT_SAN = False
        Dim p1 As Point3d = Get_Point_SAN(vbLf & "Chọn cạnh bên trái của ô sàn: ")
        If SYS_GET_OUT_SAN = True Then
            GoTo ketthuc
        End If
        Dim p2 As Point3d = Get_Point_SAN(vbLf & "Chọn cạnh bên phải của ô sàn: ")
        If SYS_GET_OUT_SAN = True Then
            GoTo ketthuc
        End If
        Dim p3 As Point3d = Get_Point_SAN(vbLf & "Chọn cạnh phái dưới của ô sàn: ")
        If SYS_GET_OUT_SAN = True Then
            GoTo ketthuc
        End If
        Dim p4 As Point3d = Get_Point_SAN(vbLf & "Chọn cạnh phía trên của ô sàn: ")
        If SYS_GET_OUT_SAN = True Then
            GoTo ketthuc
        End If
        Dim minx As Decimal = Math.Min(p1.X, Math.Min(p2.X, Math.Min(p3.X, p4.X)))
        Dim maxx As Decimal = Math.Max(p1.X, Math.Max(p2.X, Math.Max(p3.X, p4.X)))
        Dim miny As Decimal = Math.Min(p1.Y, Math.Min(p2.Y, Math.Min(p3.Y, p4.Y)))
        Dim maxy As Decimal = Math.Max(p1.Y, Math.Max(p2.Y, Math.Max(p3.Y, p4.Y)))
        Dim w1 As Decimal = maxx - minx 'Rộng
        Dim w2 As Decimal = maxy - miny
        ' w3 is the shorter side of the bounding box of the four points. It is zero when all four
        ' points share an X or a Y, for example when every pick lies on one vertical line.
        Dim w3 As Decimal = Math.Min(w1, w2)
        If w3 <= 0 Then
            MsgBox("Các điểm chọn không thỏa mãn điều kiện: cạnh ngắn của ô sàn phải có chiều dài > 0", MsgBoxStyle.Information, "Thông báo !")
            GoTo ketthuc
        End If
        'Tính số khoảng cách thép
        If SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = 0 Then SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = 200
        Dim a As Decimal = w3 / 4
        ' Math.Round on a Decimal rounds halves to even. A 2000-wide short side gives a = 500, and
        ' with the spacing at 200 that is 2.5, which rounds to 2. A 6000 by 4000 box gives a =
        ' 1000 and a count of 5.
        Dim pCount As Decimal = Math.Round(a / SYS_Config_SAN.E_Khoang_cach_thep_cau_tao)
        If pCount = 0 Then pCount = 1
        ' The total is the count times twice the sum of the two sides. For the 6000 by 4000
        ' example, 5 × 10000 × 2 = 100000, which is passed through Round_50_SAN.
        Dim P_THI_COng As Decimal = Round_50_SAN(pCount * (w1 + w2) * 2)
        ' The text height is the configured height times the drawing scale, for example 2.5 × 50 =
        ' 125. A product of 0 falls back to 125.
        Dim TextHeight As Decimal = SYS_Config_SAN.A_TextHeight * SYS_Work_Log.A_Draw_Scale_SAN
        If TextHeight = 0 Then TextHeight = 125
        Add_Text_THEP_GIA_with_XData(minx / 2 + maxx / 2, miny / 2 + maxy / 2, TextHeight, P_THI_COng, 101)
' This label is reached on success, on a cancelled pick and on a zero-width box, so the closing
' message always prints.
ketthuc:
        Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "Thanks for using slabsteel.example")
    End Sub

    ''' <summary>
    ''' Each toolbar link opens its configured link_ address through OpenBrowser. The video link is
    ''' also marked as visited.
    ''' </summary>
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
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VTS1)
    End Sub

    ''' <summary>
    ''' Applies the same save and validation steps as Button10 but queues vethepsans_sxcad, the
    ''' selection-based command. SYS_VeTheoPalette is left as it is, and the queued command reloads
    ''' CONFIG and the work log itself.
    ''' </summary>
    Private Sub ChonVung_VeThep_Click(sender As Object, e As EventArgs) Handles ChonVung_VeThep.Click
        SYS_Config_SAN.A_TextHeight = Val(txtCaoText.Text)
        CONFIG_Save()
        Using EDs.DOC.LockDocument
            Call Khoi_Tao_sxcad()
            Tbls.InitContents()
            With txtTyLeBanVe
                If Val(.Text) <= 0 Then
                    MsgBox("Giá trị nhập không hợp lệ!", MsgBoxStyle.Information, "Thông báo !")
                    .SelectAll()
                    .Focus()
                    Return
                End If
            End With
            With txtBar_Fi
                If Val(.Text) <= 0 Then
                    MsgBox("Giá trị nhập không hợp lệ!", MsgBoxStyle.Information, "Thông báo !")
                    .SelectAll()
                    .Focus()
                    Return
                End If
            End With
            With txtBar_A
                If Val(.Text) <= 0 Then
                    MsgBox("Giá trị nhập không hợp lệ!", MsgBoxStyle.Information, "Thông báo !")
                    .SelectAll()
                    .Focus()
                    Return
                End If
            End With
            Me.Hide()
            If SYS_GET_OUT_SAN = False Then
                Call Create_Dim_Style_SAN(SYS_Draw_Scale_SAN_SAN)
            End If
            ' As in Button10, the save must come before the command is queued, because
            ' vethepsans_sxcad takes the scale and bar type from the saved work log.
            Call Work_Log_Save1()
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            ed.WriteMessage(vbLf & "sxCAD chúc bạn làm việc hiệu quả *_*")
            SoHieuThep.Text = GetSetting(appName:="SXCAD.MBD",
                      section:=Me.GetType.Name,
                       key:=SoHieuThep.Name,
                       [default]:="")
            Dim acDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            acDoc.SendStringToExecute("vethepsans_sxcad ", True, False, False)
        End Using
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        View_AutoCAD()
    End Sub
End Class

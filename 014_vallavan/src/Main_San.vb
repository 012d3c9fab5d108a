' Runs a movable settings form and the AutoCAD commands it starts. Each command button hides the
' form and queues a command with SendStringToExecute. The drawing button first checks its inputs
' and writes them to a random-access record file with Work_Log_Save1, then queues
' vethepsan_vallavan, which reads that record back with Work_Log_Load1, takes point picks and
' chooses a drawing routine by SYS_BAR_TYPE. SYS_Work_Log, SYS_BAR_TYPE, SYS_GET_OUT_SAN and the
' scale and dimension-style variables are shared module state, so form handlers and commands pass
' data through them and not through parameters. Ve_Thep_Gia_Thep_Mu measures a picked panel and
' places a length text at its centre.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.GraphicsInterface

Public Class Main_san
    ''' <summary>
    ''' True only between a mouse-down and a mouse-up on the panel. While it is true, each
    ''' mouse-move moves the form.
    ''' </summary>
    Dim drag As Boolean = False
    ''' <summary>
    ''' Screen cursor position at mouse-down. Each move works out the total offset from this point,
    ''' not a step from the last move, so rounding does not build up.
    ''' </summary>
    Dim dragCursor As Point
    ''' <summary>
    ''' Form location at mouse-down. The total cursor offset is added to it.
    ''' </summary>
    Dim dragForm As Point
    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Unflag the drag.
        drag = False
    End Sub

    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim scrwidth As Integer = SystemInformation.VirtualScreen.Width
        Dim scrheight As Integer = SystemInformation.VirtualScreen.Height
        ' If it is dragging then move the form.
        If drag Then
            ' Example: the cursor went down at (500,300) and is now at (530,280), so pos is
            ' (30,-20). A form that started at (100,100) moves to (130,80).
            Dim pos As Point = Point.Subtract(Cursor.Position, New Size(dragCursor))
            Dim finalpoint As Point = Point.Add(dragForm, New Size(pos))

            ' Ensure the form stays inside the screen area
            If finalpoint.X < 0 Then
                finalpoint.X = 0
            End If

            If finalpoint.Y < 0 Then
                finalpoint.Y = 0
            End If

            ' The right and bottom checks run after the left and top checks. If the form is larger
            ' than the screen, the right and bottom limits win and X or Y can end up negative.
            If finalpoint.X + Me.Width > scrwidth Then
                finalpoint.X = scrwidth - Me.Width
            End If

            If finalpoint.Y + Me.Height > scrheight Then
                finalpoint.Y = scrheight - Me.Height
            End If

            Me.Location = finalpoint
        End If
    End Sub

    Private Sub Panel1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Set the drag flag.
        drag = True

        ' Keep the original cursor position.
        dragCursor = Cursor.Position
        ' Cursor and form positions are captured together, so the first move computes an offset of
        ' zero.
        dragForm = Me.Location
    End Sub

    Private Sub btnThuNho_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub btnDong_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each plain command button follows the same pattern: hide the form, then queue a command
    ''' name. The trailing space works as Enter. The flags activate the document, do not wrap up an
    ''' inactive document and do not echo the command.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Hide()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        doc.SendStringToExecute("MCS_VALLAVAN ", True, False, False)
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.Hide()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        doc.SendStringToExecute("CLT_VALLAVAN ", True, False, False)
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Me.Hide()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        doc.SendStringToExecute("CT1_VALLAVAN ", True, False, False)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Hide()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        doc.SendStringToExecute("CDS_VALLAVAN ", True, False, False)
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click

        Dim p As New Active_main
        ' The command is queued only when Kiem_Tra_Ban_Quyen99 returns True. Otherwise a new
        ' Active_main is shown modally and the form stays visible.
        Dim r As Boolean = p.Kiem_Tra_Ban_Quyen99()
        If (r = True) Then
            Me.Hide()

            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
            doc.SendStringToExecute("TKS1_VALLAVAN ", True, False, False)
            Dim ed1 As Editor = Application.DocumentManager.MdiActiveDocument.Editor
            ed1.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")
            ' SetLayerColor_SETUP runs here after the command is queued, so it runs before the
            ' queued command.
            SetLayerColor_SETUP()
        Else
            Dim p1 As New Active_main
            Application.ShowModalDialog(p1)
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Hide()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        doc.SendStringToExecute("STS_VALLAVAN ", True, False, False)
    End Sub

    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' Val reads the leading number, so "150mm" gives 150, while "" or "abc" gives 0 and is
        ' rejected. Only these three fields are checked before saving.
        If Val(txtTyLeBanVe.Text) <= 0 Then
            MsgBox("Giá trị nhập không hợp lệ!", vbInformation, "Thông báo !")
            With txtTyLeBanVe
                .SelectAll()
                .Focus()
            End With
            Return
        End If
        If Val(txtBar_Fi.Text) <= 0 Then
            MsgBox("Giá trị nhập không hợp lệ!", vbInformation, "Thông báo !")
            With txtBar_Fi
                .SelectAll()
                .Focus()
            End With
            Return
        End If

        If Val(txtBar_A.Text) <= 0 Then
            MsgBox("Giá trị nhập không hợp lệ!", vbInformation, "Thông báo !")
            With txtBar_A
                .SelectAll()
                .Focus()
            End With
            Return
        End If

        Me.Hide()

        ' Order: set up the drawing environment, then, unless SYS_GET_OUT_SAN is set, create the
        ' dimension style for SYS_Draw_Scale_SAN_SAN. txtTyLeBanVe_TextChanged keeps that value in
        ' step with the scale box.
        Call Khoi_Tao_Moi_Truong_Do_Hoa_SAN()

        ' The Then branch is empty, so a True flag skips only the two dimension-style calls.
        ' Saving and queueing the command still happen.
        If SYS_GET_OUT_SAN = True Then
        Else
            Call Create_Dim_Style_SAN(SYS_Draw_Scale_SAN_SAN)
            Call Update_Dim_Style_Theo_Chieu_Cao_Chu_Co_So()
        End If

        ' Must run before the drawing command is queued. vethepsan_vallavan reads its settings back
        ' from the saved file, not from this form.
        Work_Log_Save1()

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "Cảm ơn bạn đã sử dụng vallaVan!")

        SetLayerColor_SETUP()

        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument()
        doc.SendStringToExecute("vethepsan_vallavan ", True, False, False)
    End Sub

    Private Sub Main_san_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Fills the controls from the saved record when the form opens, or from the defaults if
        ' the file cannot be read.
        Call Work_Log_Load1()
    End Sub

    Private Sub txtTyLeBanVe_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTyLeBanVe.TextChanged
        ' Keeps the shared scale in step with every keystroke. "12.5" gives 12 because CInt rounds
        ' half to even, and an empty box gives 0.
        SYS_Draw_Scale_SAN_SAN = CInt(Val(txtTyLeBanVe.Text))
    End Sub

    Private Sub txtL1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtL1.TextChanged
        ' A one-way mirror: typing in L1 overwrites L3. L3 can still be edited on its own until L1
        ' changes again.
        txtL3.Text = txtL1.Text
    End Sub

    Private Sub picType1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType1.Click
        ' Each picture click stores a type code and swaps the preview image. Codes 1 and 2 hide
        ' the L1 and L3 inputs, while codes 5, 7 and 8 show them.
        SYS_BAR_TYPE = 1 ' Thep_Duoi_Moc
        picBarType.Image = My.Resources.Thep_Duoi_Moc
        txtL1.Visible = False
        txtL3.Visible = False
        lblL.Visible = False
        lblL1.Visible = False
        lblL3.Visible = False
    End Sub

    Private Sub picType5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType5.Click
        SYS_BAR_TYPE = 5 ' Thep_Duoi_Mu
        picBarType.Image = My.Resources.Thep_Duoi_Mu
        txtL1.Visible = True
        txtL3.Visible = True
        lblL.Visible = True
        lblL1.Visible = True
        lblL3.Visible = True

    End Sub

    Private Sub picType7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType7.Click
        SYS_BAR_TYPE = 7 ' Thep_Tren_Mu_Loai_2        
        picBarType.Image = My.Resources.Thep_Tren_Mu_Loai_2
        txtL1.Visible = True
        txtL3.Visible = True
        lblL.Visible = True
        lblL1.Visible = True
        lblL3.Visible = True
    End Sub

    Private Sub picType8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picType8.Click
        SYS_BAR_TYPE = 8 ' Thep_Tren_Mu_Loai_3        
        picBarType.Image = My.Resources.Thep_Tren_Mu_Loai_3
        txtL1.Visible = True
        txtL3.Visible = True
        lblL.Visible = True
        lblL1.Visible = True
        lblL3.Visible = True

    End Sub

    Private Sub PictureBox2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox2.Click
        ' Stores the same code 7 as picType7 but shows a different image. The drawing branch is
        ' therefore the same, and only the preview differs.
        SYS_BAR_TYPE = 7 ' Thep_Tren_Mu_Loai_2                
        picBarType.Image = My.Resources.thep_tren_bien
        txtL1.Visible = True
        txtL3.Visible = True
        lblL.Visible = True
        lblL1.Visible = True
        lblL3.Visible = True
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        SYS_BAR_TYPE = 2 ' Thep_Duoi_Thang_Loai_1
        picBarType.Image = My.Resources.thep_duoi_thang
        txtL1.Visible = False
        txtL3.Visible = False
        lblL.Visible = False
        lblL1.Visible = False
        lblL3.Visible = False

    End Sub

    Public Sub Set_Pic_Bar_Type1()
        ' Restores the preview for a code loaded from file. Only codes 3, 4, 6 and 9 are handled
        ' here. Any other code leaves the image and the L1 and L3 visibility as they were.
        Select Case SYS_BAR_TYPE
            Case 3 ' Thep_Duoi_Thang_Loai_2
                picBarType.Image = My.Resources.Thep_Duoi_Thang_Loai_2
                txtL1.Visible = False
                txtL3.Visible = False
                lblL.Visible = False
                lblL1.Visible = False
                lblL3.Visible = False
            Case 4 ' Thep_Duoi_Thang_Loai_3        
                picBarType.Image = My.Resources.Thep_Duoi_Thang_Loai_3
                txtL1.Visible = False
                txtL3.Visible = False
                lblL.Visible = False
                lblL1.Visible = False
                lblL3.Visible = False
            Case 6 ' Thep_Tren_Mu_Loai_1
                picBarType.Image = My.Resources.Thep_Tren_Mu_Loai_1
                txtL1.Visible = True
                txtL3.Visible = True
                lblL.Visible = True
                lblL1.Visible = True
                lblL3.Visible = True
            Case 9 ' Thep_Tren_Thang    
                picBarType.Image = My.Resources.Thep_Tren_Thang
                txtL1.Visible = False
                txtL3.Visible = False
                lblL.Visible = False
                lblL1.Visible = False
                lblL3.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' C, E and F use CInt on the raw text, which throws on empty or non-numeric text. A and B use
    ''' Val, which yields 0 instead. CInt also rounds halves to even, so "8.5" becomes 8.
    ''' </summary>
    Public Sub Work_Log_Save1()
        SYS_Work_Log.A_Draw_Scale_SAN = CInt(Val(txtTyLeBanVe.Text))
        SYS_Work_Log.B_FI = CInt(Val(txtBar_Fi.Text))
        SYS_Work_Log.C_A = CInt(txtBar_A.Text)
        SYS_Work_Log.D_BarType = SYS_BAR_TYPE
        SYS_Work_Log.E_L1 = CInt(txtL1.Text)
        SYS_Work_Log.F_L3 = CInt(txtL3.Text)
        ' The three options are checked in turn. If none is checked, G_PHUONG keeps the value it
        ' already had.
        If optPhuongX.Checked = True Then
            SYS_Work_Log.G_PHUONG = 1
        End If
        If optPhuongY.Checked = True Then
            SYS_Work_Log.G_PHUONG = 2
        End If
        If optPhuongKhac.Checked = True Then
            SYS_Work_Log.G_PHUONG = 3
        End If
        ' The old file is deleted first, so the new file holds exactly one record.
        Dim ff As String = Return_App_Path_SAN() + "csd3.arx"
        If (IO.File.Exists(ff) = True) Then IO.File.Delete(ff)
        Dim ff3 As Integer = FreeFile()
        ' Random mode with a record length of Len(SYS_Work_Log). FilePut writes the structure as
        ' record 1, the record Work_Log_Load1 reads first.
        FileOpen(ff3, ff, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Write, , Len(SYS_Work_Log))
        FilePut(ff3, SYS_Work_Log, 1)
        FileClose(ff3)
    End Sub

    Public Sub Work_Log_Load1()
        Dim ff As String = Return_App_Path_SAN() + "csd3.arx"
        Dim ff1 As Integer = FreeFile()
        Try
            ' A record number of -1 means the next record, which is record 1 on a file just
            ' opened.
            FileOpen(ff1, ff, Microsoft.VisualBasic.OpenMode.Random, OpenAccess.Read, , Len(SYS_Work_Log))
            FileGet(ff1, SYS_Work_Log, -1)
        Catch ex As System.Exception
            ' Any failure to open or read, such as a missing file, overwrites every field with
            ' defaults: scale 50, FI 8, A 150, type 1, L1 and L3 150, direction 1. Any partly read
            ' values are replaced.
            SYS_Work_Log.A_Draw_Scale_SAN = 50
            SYS_Work_Log.B_FI = 8
            SYS_Work_Log.C_A = 150
            SYS_Work_Log.D_BarType = 1
            SYS_Work_Log.E_L1 = 150
            SYS_Work_Log.F_L3 = 150
            SYS_Work_Log.G_PHUONG = 1
        End Try
        ' Runs after both the read path and the default path.
        FileClose(ff1)

        ' Integers are assigned to Text by implicit conversion. Setting the scale box raises its
        ' TextChanged handler, which also updates SYS_Draw_Scale_SAN_SAN.
        txtTyLeBanVe.Text = SYS_Work_Log.A_Draw_Scale_SAN
        txtBar_Fi.Text = SYS_Work_Log.B_FI
        txtBar_A.Text = SYS_Work_Log.C_A
        SYS_BAR_TYPE = SYS_Work_Log.D_BarType
        ' Must follow the SYS_BAR_TYPE assignment, because Set_Pic_Bar_Type1 reads that value.
        Set_Pic_Bar_Type1()

        txtL1.Text = SYS_Work_Log.E_L1
        txtL3.Text = SYS_Work_Log.F_L3
        ' A stored direction outside 1 to 3 leaves the option buttons untouched.
        Select Case SYS_Work_Log.G_PHUONG
            Case 1
                optPhuongX.Checked = True
            Case 2
                optPhuongY.Checked = True
            Case 3
                optPhuongKhac.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' Shows a new instance of the form modally. The closing message prints once the dialog is
    ''' closed, and any command a button queued runs after this command ends.
    ''' </summary>
    <CommandMethod("VTS1_VALLAVAN")> _
    Public Sub Ve_Thep_San()
        Call CONFIG_Load()
        Dim p As New Main_san
        Application.ShowModalDialog(p)

        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "Thanks for using steelcad.example")
    End Sub

    ''' <summary>
    ''' As an instance command method, this runs on an object AutoCAD creates for the command, not
    ''' on the dialog the user saw. Work_Log_Load1 therefore fills that object's controls, and the
    ''' settings come only from the saved file.
    ''' </summary>
    <CommandMethod("vethepsan_vallavan")> _
    Public Sub VTS_Ve_Thep_San_Ex()
        Call CONFIG_Load()
        Call Work_Log_Load1()
        SYS_Draw_Scale_SAN_SAN = SYS_Work_Log.A_Draw_Scale_SAN
        ' A scale of 50 gives the style name "S.DIM50".
        SYS_DIM_STYLE_SAN = "S.DIM" + CStr(SYS_Draw_Scale_SAN_SAN)

        SYS_BAR_TYPE = SYS_Work_Log.D_BarType

        Dim P1 As Point3d : P1 = New Point3d(0, 0, 0)
        Dim P2 As Point3d : P2 = New Point3d(0, 0, 0)
        Dim P3 As Point3d : P3 = New Point3d(0, 0, 0)
        Dim P4 As Point3d : P4 = New Point3d(0, 0, 0)
        Dim P5 As Point3d : P5 = New Point3d(0, 0, 0)
        Dim P6 As Point3d : P6 = New Point3d(0, 0, 0)

        Dim P1a As Point3d : P1a = New Point3d(0, 0, 0)
        Dim P1b As Point3d : P1b = New Point3d(0, 0, 0)

        ' After each pick, a set SYS_GET_OUT_SAN jumps to Thoat. This skips all drawing but still
        ' saves.
        P1 = Get_Point_SAN("Chọn điểm P1: ")
        If SYS_GET_OUT_SAN = True Then GoTo Thoat
        P2 = Get_Point_SAN_with_RLine(P1, vbLf & "Chọn điểm P2: ")
        If SYS_GET_OUT_SAN = True Then GoTo Thoat

        ' Example: direction 1 with P1 (0,0) and P2 (100,2000) gives |dx| 100 < |dy| 2000, so the
        ' user is asked. Yes switches to 2 and ticks Y on both myPalette and this instance. The
        ' next block then sees |dx| < |dy| and does not ask again, and equal spans trigger neither
        ' prompt.
        If SYS_Work_Log.G_PHUONG = 1 Then
            If Math.Abs(P1.X - P2.X) < Math.Abs(P1.Y - P2.Y) Then
                If MsgBox("Bạn có muốn chuyển sang phương Y?", vbYesNo + vbQuestion, "Thông báo") = vbYes Then
                    myPalette.optPhuongY.Checked = True
                    optPhuongY.Checked = True
                    SYS_Work_Log.G_PHUONG = 2
                End If
            End If
        End If

        If SYS_Work_Log.G_PHUONG = 2 Then
            If Math.Abs(P1.X - P2.X) > Math.Abs(P1.Y - P2.Y) Then
                If MsgBox("Bạn có muốn chuyển sang phương X?", vbYesNo + vbQuestion, "Thông báo") = vbYes Then
                    myPalette.optPhuongX.Checked = True
                    optPhuongX.Checked = True
                    SYS_Work_Log.G_PHUONG = 1
                End If
            End If
        End If

        P3 = Get_Point_SAN(vbLf & "Chọn điểm P3 (khoảng đặt thép): ")
        If SYS_GET_OUT_SAN = True Then GoTo Thoat
        P4 = Get_Point_SAN_with_RLine(P3, vbLf & "Chọn điểm P4 (khoảng đặt thép): ")
        If SYS_GET_OUT_SAN = True Then GoTo Thoat

        ' The P3 to P4 line is drawn at once, before the type-specific picks, so it remains even
        ' if a later step is cancelled.
        Call Khoang_Rai_2(P3, P4)

        Dim iTime As Integer
        Dim iTime1 As Integer


        ' Only codes 3, 4, 7 and 8 need P5, P6 and a dialog. For the other codes, P5 and P6 stay
        ' at the origin and iTime and iTime1 stay 0.
        Select Case SYS_BAR_TYPE
            Case 3, 7
                P5 = Get_Point_SAN(vbLf & "Chọn điểm P5: ")
                If SYS_GET_OUT_SAN = True Then GoTo Thoat

                P6 = Get_Point_SAN_with_RLine(P5, vbLf & "Chọn điểm P6: ")
                If SYS_GET_OUT_SAN = True Then GoTo Thoat
                Dim SpanLen As Double
                ' The span is the larger of |dx| and |dy|. Example: P5 (0,0) and P6 (4000,150)
                ' give 4000, and the suggested length is 4000/4 = 1000 before Round_50_SAN.
                SpanLen = Math.Max(Math.Abs(P5.X - P6.X), Math.Abs(P5.Y - P6.Y))

                With frmBar_Setting_1
                    .txtSpanLen.Text = SpanLen
                    .txtBarLen.Text = Round_50_SAN(SpanLen / 4)
                    ' The count is read from the shared result variable only on OK. Cancel jumps
                    ' to Thoat, leaving just the P3 to P4 line.
                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        iTime = SYS_DIALOG_RESULT_INTEGER_1
                    Else
                        GoTo Thoat
                    End If
                End With

            Case 4, 8
                P5 = Get_Point_SAN(vbLf & "Chọn điểm P5: ")
                If SYS_GET_OUT_SAN = True Then GoTo Thoat

                P6 = Get_Point_SAN_with_RLine(P5, vbLf & "Chọn điểm P6: ")
                If SYS_GET_OUT_SAN = True Then GoTo Thoat

                Dim SpanLen As Double
                SpanLen = Math.Max(Math.Abs(P5.X - P6.X), Math.Abs(P5.Y - P6.Y))

                ' Both span and length pairs start from the same measured span. The dialog returns
                ' two counts, which go to the Loai_3 routines.
                With frmBar_Setting_2
                    .txtSpanLen_1.Text = SpanLen
                    .txtBarLen_1.Text = Round_50_SAN(SpanLen / 4)
                    .txtSpanLen_2.Text = SpanLen
                    .txtBarLen_2.Text = Round_50_SAN(SpanLen / 4)
                    If .ShowDialog() = Windows.Forms.DialogResult.OK Then
                        iTime = SYS_DIALOG_RESULT_INTEGER_1
                        iTime1 = SYS_DIALOG_RESULT_INTEGER_2
                    Else
                        GoTo Thoat
                    End If
                End With

        End Select

        ' Any code outside 1 to 9 draws nothing and falls through to Thoat.
        Select Case SYS_BAR_TYPE
            Case 1 'Thép dưới móc
                DRAW_Thep_Duoi_Moc(P1, P2, P3, P4)
            Case 2 'Thép dưới thẳng
                DRAW_Thep_Duoi_Thang_Loai_1(P1, P2, P3, P4)
            Case 3 ' Thep_Duoi_Thang_Loai_2
                DRAW_Thep_Duoi_Thang_Loai_2(P1, P2, P3, P4, iTime)
            Case 4 ' Thep_Duoi_Thang_Loai_3
                DRAW_Thep_Duoi_Thang_Loai_3(P1, P2, P3, P4, iTime, iTime1)
            Case 5 'Thép dưới mũ
                DRAW_Thep_Duoi_Mu(P1, P2, P3, P4)

            Case 6 ' Thép trên mũ loại 1
                DRAW_Thep_Tren_Mu_Loai_1(P1, P2, P3, P4)
            Case 7 ' Thép trên mũ loại 2
                DRAW_Thep_Tren_Mu_Loai_2(P1, P2, P3, P4, iTime)
            Case 8 ' Thép trên mũ loại 3
                DRAW_Thep_Tren_Mu_Loai_3(P1, P2, P3, P4, iTime, iTime1)
            Case 9 'Thép trên thẳng    
                DRAW_Thep_Tren_Thang(P1, P2, P3, P4)
        End Select

' Reached on both completion and cancel. The save writes back the values this instance loaded at
' the start, together with any direction switch chosen above.
Thoat:
        Call Work_Log_Save1()

    End Sub



    ''' <summary>
    ''' Computes the direction angle from P1 to P2 and moves each end outward along it by
    ''' Chieu_Dai_Tang_Truong. With that length at 0, the vertices equal P1 and P2. The values pass
    ''' through Decimal, Z is dropped, and the two points are drawn as a polyline on layer LA.KHAC.
    ''' </summary>
    Public Sub Khoang_Rai_2(ByVal P1 As Point3d, ByVal P2 As Point3d)
        Dim Cx11 As Decimal
        Dim Cy11 As Decimal
        Dim Cx22 As Decimal
        Dim Cy22 As Decimal

        Dim CCx As Decimal
        Dim CCy As Decimal
        Dim GCx As Decimal
        Dim GCy As Decimal

        Cx11 = P1.X
        Cy11 = P1.Y
        Cx22 = P2.X
        Cy22 = P2.Y

        Dim Alpha As Decimal
        ' Atan2 gives the angle in radians of the P1 to P2 direction, and gives 0 when the points
        ' coincide. Example: an extension of 100 with P1 (0,0) and P2 (1000,0) would give vertices
        ' (-100,0) and (1100,0).
        Alpha = Math.Atan2(Cy22 - Cy11, Cx22 - Cx11)

        Dim Chieu_Dai_Tang_Truong As Decimal
        Chieu_Dai_Tang_Truong = 0

        GCx = Cx11 - Chieu_Dai_Tang_Truong * Math.Cos(Alpha)
        GCy = Cy11 - Chieu_Dai_Tang_Truong * Math.Sin(Alpha)
        CCx = Cx22 + Chieu_Dai_Tang_Truong * Math.Cos(Alpha)
        CCy = Cy22 + Chieu_Dai_Tang_Truong * Math.Sin(Alpha)

        Dim Vertex11 As Autodesk.AutoCAD.Geometry.Point2d = New Autodesk.AutoCAD.Geometry.Point2d()
        Dim Vertex22 As Autodesk.AutoCAD.Geometry.Point2d = New Autodesk.AutoCAD.Geometry.Point2d()

        Vertex11 = New Point2d(GCx, GCy)
        Vertex22 = New Point2d(CCx, CCy)

        Dim pArray As ArrayList = New ArrayList()
        pArray.Add(Vertex11)
        pArray.Add(Vertex22)
        Call Khoang_Rai1(pArray, "LA.KHAC")

    End Sub


    ''' <summary>
    ''' Appends one lightweight polyline to model space. It has one vertex per ArrayList entry, in
    ''' list order, with zero bulge and width, on the named layer. Each entry must unbox to Point2d.
    ''' The Catch handles only AutoCAD runtime exceptions, and other exceptions propagate to the
    ''' caller.
    ''' </summary>
    Public Sub Khoang_Rai1(ByVal pArray As ArrayList, ByVal LayName As String)
        Try
            'Get the current database and start the Transaction Manager

            Dim pDoc As Document
            pDoc = Application.DocumentManager.MdiActiveDocument
            Dim acCurDb As Database = pDoc.Database

            Dim acTrans As Transaction
            acTrans = acCurDb.TransactionManager.StartTransaction

            ' Disposing an uncommitted transaction aborts it, so an exception before Commit leaves
            ' the drawing unchanged.
            Using acTrans
                'Get the current database and start a transaction
                Dim acBlkTbl As BlockTable
                acBlkTbl = acTrans.GetObject(acCurDb.BlockTableId, _
                                             OpenMode.ForRead)

                'Open the Block table record Model space for write
                Dim acBlkTblRec As BlockTableRecord
                acBlkTblRec = acTrans.GetObject(acBlkTbl(BlockTableRecord.ModelSpace), _
                                                OpenMode.ForWrite)

                Dim pLine As Autodesk.AutoCAD.DatabaseServices.Polyline = New Autodesk.AutoCAD.DatabaseServices.Polyline()

                pLine.SetDatabaseDefaults()

                'Gan toa do
                For i As Integer = 0 To pArray.Count - 1
                    Dim vTem As Point2d
                    vTem = pArray(i)
                    ' Vertices are added in order at index i, so each one goes at the end and the
                    ' polyline follows the list sequence.
                    pLine.AddVertexAt(i, vTem, 0, 0, 0)

                Next

                pLine.ConstantWidth = 0

                'gan layer
                pLine.Layer = LayName

                acBlkTblRec.AppendEntity(pLine)
                acTrans.AddNewlyCreatedDBObject(pLine, True)

                acTrans.Commit()
            End Using

        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            MsgBox("Err Addline_SÀN", MsgBoxStyle.Exclamation, "Thông báo!")
        End Try

    End Sub


    Private Sub LinkLabel111_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Marks the link as visited and opens a fixed page with the shell's default handler.
        LinkLabel111.LinkVisited = True
        System.Diagnostics.Process.Start("https://www.steelcad.example/videos/thep-san")
    End Sub


    ''' <summary>
    ''' Loads both work logs and the configuration, clears the exit flag, then takes four picks.
    ''' Only their combined extents matter, so the pick order does not change the result.
    ''' </summary>
    <CommandMethod("CT1_VALLAVAN")> _
Public Sub Ve_Thep_Gia_Thep_Mu()

        Call Work_Log_Load()
        Call Work_Log_Load1()
        Call CONFIG_Load()
        SYS_GET_OUT_SAN = False

        Dim PT1, PT2, PT3, PT4 As Point3d
        PT1 = Get_Point_SAN(vbLf & "Chọn cạnh bên trái của ô sàn: ")
        If SYS_GET_OUT_SAN = True Then GoTo Thoat
        PT2 = Get_Point_SAN(vbLf & "Chọn cạnh bên phải của ô sàn: ")
        If SYS_GET_OUT_SAN = True Then GoTo Thoat
        PT3 = Get_Point_SAN(vbLf & "Chọn cạnh phái dưới của ô sàn: ")
        If SYS_GET_OUT_SAN = True Then GoTo Thoat
        PT4 = Get_Point_SAN(vbLf & "Chọn cạnh phía trên của ô sàn: ")
        If SYS_GET_OUT_SAN = True Then GoTo Thoat

        Dim CX_Min, CX_Max, CY_Min, CY_Max As Decimal
        Dim Span_Len_X, Span_Len_Y As Decimal
        Dim Span_Cay_Thep As Decimal

        ' The bounding box of the four picks, taken from the smallest and largest X and Y.
        CX_Min = Math.Min(PT1.X, Math.Min(PT2.X, Math.Min(PT3.X, PT4.X)))
        CX_Max = Math.Max(PT1.X, Math.Max(PT2.X, Math.Max(PT3.X, PT4.X)))

        CY_Min = Math.Min(PT1.Y, Math.Min(PT2.Y, Math.Min(PT3.Y, PT4.Y)))
        CY_Max = Math.Max(PT1.Y, Math.Max(PT2.Y, Math.Max(PT3.Y, PT4.Y)))

        Span_Len_X = CX_Max - CX_Min
        Span_Len_Y = CY_Max - CY_Min

        ' Uses the shorter side. This is 0 when all picks share an X or a Y, and that case is
        ' rejected below.
        Span_Cay_Thep = Math.Min(Span_Len_X, Span_Len_Y)

        If Span_Cay_Thep <= 0 Then
            MsgBox("Các điểm chọn không thỏa mãn điều kiện: cạnh ngắn của ô sàn phải có chiều dài > 0", vbInformation, "Thông báo !")
            GoTo Thoat
        End If

        ' A spacing of 0 is replaced with 200 in the shared configuration, so the division below
        ' cannot divide by zero.
        If SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = 0 Then
            SYS_Config_SAN.E_Khoang_cach_thep_cau_tao = 200
        End If

        Dim SpanLen_Div_4 As Decimal
        Dim x_div_SKTTTT As Decimal
        Dim Temp1 As Decimal
        Dim Len_Thep_Gia, Len_Thep_Gia_Rounded50 As Decimal
        Dim h_Text_Thep_Gia As Decimal
        ' Example: sides of 3000 and 5000 give 3000, then 3000/4 = 750, and 750/200 = 3.75, which
        ' rounds to 4. The length is 4 × 8000 × 2 = 64000 before Round_50_SAN. Math.Round rounds
        ' half to even, so 2.5 gives 2.
        SpanLen_Div_4 = Span_Cay_Thep / 4
        x_div_SKTTTT = SpanLen_Div_4 / SYS_Config_SAN.E_Khoang_cach_thep_cau_tao
        Temp1 = Math.Round(x_div_SKTTTT)
        ' Small panels still count one: a side of 300 gives 300/4 = 75 and 75/200 = 0.375, which
        ' rounds to 0 and is raised to 1.
        If Temp1 = 0 Then Temp1 = 1
        Len_Thep_Gia = (Temp1 * (Span_Len_X + Span_Len_Y)) * 2
        Len_Thep_Gia_Rounded50 = Round_50_SAN(Len_Thep_Gia)

        ' Text height is the configured height times the scale, so 2.5 × 50 = 125. If the product
        ' is 0, the same 125 is used.
        h_Text_Thep_Gia = SYS_Config_SAN.A_TextHeight * SYS_Work_Log.A_Draw_Scale_SAN
        If h_Text_Thep_Gia = 0 Then h_Text_Thep_Gia = 2.5 * 50

        ' The insertion point is the centre of the bounding box. The length and the code 101 go to
        ' the text-with-XData routine.
        Call Add_Text_THEP_GIA_with_XData(CX_Min / 2 + CX_Max / 2, CY_Min / 2 + CY_Max / 2, h_Text_Thep_Gia, Len_Thep_Gia_Rounded50, 101)

' The message is written on both the completed and the cancelled paths.
Thoat:
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "Thanks for using steelcad.example")

    End Sub


    ''' <summary>
    ''' Each logo click opens the address held in a shared link variable.
    ''' </summary>
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        System.Diagnostics.Process.Start(link_WB)
    End Sub
    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(link_FB)
    End Sub
    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(link_ZL)
    End Sub
    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(link_YTB)
    End Sub
    ''' <summary>
    ''' One size shared by the four hover pictures. Each MouseEnter stores the current size before
    ''' enlarging, and the matching MouseLeave restores it.
    ''' </summary>
    Private initialSize As System.Drawing.Size

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        initialSize = pic_vallaVan.Size
        ' Enlarges by 10 percent of each side. For 48×48, 4.8 rounds to 5 on conversion to
        ' Integer, giving 53×53.
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)

    End Sub
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub
    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub
    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub
    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub
    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub
    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        View_AutoCAD()
    End Sub
    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub
End Class

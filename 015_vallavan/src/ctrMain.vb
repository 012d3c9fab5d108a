' Hosts the palette's controls, whose handlers keep shared drawing settings in step with text
' boxes and start AutoCAD commands. Most buttons queue a command on the active document with
' SendStringToExecute, where the trailing space submits it like Enter and the False echo flag
' keeps it off the command line. The main drawing button first saves settings, initialises state
' and checks inputs under a document lock, then queues its command last. Another button checks
' activation before building a steel summary table from another form's fields.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports System.Runtime.InteropServices

Public Class ctrMain
#Disable Warning IDE1006 ' Naming Styles
    <DllImport("user32.dll", SetLastError:=True, ExactSpelling:=True, CharSet:=CharSet.Ansi)> Private Shared Function SetFocus(ByVal hwnd As IntPtr) As IntPtr
    End Function
#Enable Warning IDE1006 ' Naming Styles

    ''' <summary>
    ''' Centres the dialog vertically on the picture box within the palette: with palette Top 100,
    ''' group Top 50, picture Top 20, picture Height 40 and dialog Height 200, Top becomes
    ''' 100+50+20+20-100 = 90.
    ''' </summary>
    Private Sub picBarType_Click(sender As Object, e As EventArgs) Handles picBarType.Click
        With frmBarType1
            .Left = myPalette.Left
            .Top = myPalette.Top + myPalette.grpProperties.Top + picBarType.Top + picBarType.Height / 2 - .Height / 2

            .ShowDialog()
        End With
    End Sub

    ''' <summary>
    ''' Val reads the leading number and gives 0 for text that does not start with a digit, so "abc"
    ''' sets the scale to 0. CInt then rounds to even, so "2.5" gives 2.
    ''' </summary>
    Private Sub txtTyLeBanVe_TextChanged(sender As Object, e As EventArgs) Handles txtTyLeBanVe.TextChanged
        SYS_Draw_Scale_SAN_SAN = CInt(Val(txtTyLeBanVe.Text))
    End Sub

    ''' <summary>
    ''' Each edit of txtL1 overwrites txtL3, so a value typed into txtL3 lasts only until txtL1
    ''' changes again.
    ''' </summary>
    Private Sub txtL1_TextChanged(sender As Object, e As EventArgs) Handles txtL1.TextChanged
        txtL3.Text = txtL1.Text
    End Sub
    ''' <summary>
    ''' The text height is saved before the checks below, so it persists even when a later check
    ''' exits early.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        SYS_Config_SAN.A_TextHeight = Val(txtCaoText.Text)
        CONFIG_Save()

        ' Leaving early with Exit Sub still disposes the lock, because the Using block ends.
        Using aLock = EDs.DOC.LockDocument

            Call Khoi_Tao_vallavan()

            With txtBar_Fi
                ' Blank or non-numeric input gives Val 0, so it is rejected here along with
                ' negative values.
                If Val(.Text) <= 0 Then
                    MsgBox("Giá trị nhập không hợp lệ!", vbOKOnly + vbInformation, "Thông báo !")
                    .SelectAll()
                    .Focus()
                    Exit Sub
                End If
            End With
            With txtBar_A
                If Val(.Text) <= 0 Then
                    MsgBox("Giá trị nhập không hợp lệ!", vbOKOnly + vbInformation, "Thông báo !")
                    .SelectAll()
                    .Focus()
                    Exit Sub
                End If
            End With
            If SYS_GET_OUT_SAN = False Then
                ' Focus goes to the AutoCAD main window before the dimension style is created and
                ' updated at the current drawing scale.
                Call SetFocus(Autodesk.AutoCAD.ApplicationServices.Core.Application.MainWindow.Handle)
                Create_Dim_Style_SAN(SYS_Draw_Scale_SAN_SAN)
                Update_Dim_Style_Theo_Chieu_Cao_Chu_Co_So()
            End If
            Work_Log_Save()
            Dim AcDoc As Document
            AcDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            ' The command is queued rather than run at once, so it starts only after this handler
            ' returns and the lock is released.
            AcDoc.SendStringToExecute("vethepsan_vallavan ", True, False, False)
        End Using

    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Dim frm_kichhoat As New Active_main
        ' When the check fails, the activation dialog is shown and nothing is summarised.
        If frm_kichhoat.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(frm_kichhoat)
            Exit Sub
        End If

        Dim kq = Mat_Bang_Dam.TongHopBlockSteels.TongHopThanhThep(Mat_Bang_Dam.MyCommands.taodamwpf.TenCK.Text, Mat_Bang_Dam.MyCommands.taodamwpf.SoluongCK.Text)

        ' The table is drawn only if at least one result came back.
        If kq.Any() Then Mat_Bang_Dam.TongHopBlockSteels.DrawTable(kq)

    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim AcDoc As Document
        AcDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Like the other buttons below, this only queues a named command on the active document
        ' and does nothing else.
        AcDoc.SendStringToExecute("MCS1_VALLAVAN ", True, False, False)
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim AcDoc As Document
        AcDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        AcDoc.SendStringToExecute("CLT_VALLAVAN ", True, False, False)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim AcDoc As Document
        AcDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        AcDoc.SendStringToExecute("STS_VALLAVAN ", True, False, False)


    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim AcDoc As Document
        AcDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        AcDoc.SendStringToExecute("CT1_VALLAVAN ", True, False, False)

    End Sub

    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim AcDoc As Document
        AcDoc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        AcDoc.SendStringToExecute("CDS_VALLAVAN ", True, False, False)
    End Sub
End Class

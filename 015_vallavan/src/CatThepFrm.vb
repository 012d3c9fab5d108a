' Shows a settings dialog inside AutoCAD whose buttons close it and queue further AutoCAD
' commands. Four values (Lmax, tyleL, NoiChong and a two-option PhuongAnCatThep choice) are stored
' as four newline-separated lines in FILE_PATH_CatThep. They are loaded when the form opens,
' written back on confirm, and replaced by defaults on request or when the file is missing. The
' CTT_SXCAD1 command either shows the Active_main dialog or opens a workbook stored beside the
' plugin assembly.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.CatThep
Imports System.IO
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window

Public Class CatThepFrm

    <CommandMethod("CTT1_SXCAD")>
    Public Sub form()
        ' Each run builds a new form, so the Load handler rereads the settings file every time.
        Dim obj As New CatThepFrm
        Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(obj)
    End Sub
    Private Sub chon_bang_cat_Thep_Click(sender As Object, e As EventArgs) Handles chon_bang_cat_Thep.Click
        ' The trailing space in the queued string submits the command, which runs after this
        ' handler returns.
        Using EDs.DOC.LockDocument
            Me.Close()
            'Phần gửi lệnh cho CAD chạy
            Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            doc.SendStringToExecute("CATTHEP_VALLAVAN ", True, False, False)
        End Using
    End Sub

    Private Sub XuatBang_Excel_Click(sender As Object, e As EventArgs) Handles XuatBang_Excel.Click
        Me.Close()
        'Phần gửi lệnh cho CAD chạy
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        doc.SendStringToExecute("TOEXCEL ", True, False, False)
    End Sub

    Private Sub CatThep_Excel_Click(sender As Object, e As EventArgs) Handles CatThep_Excel.Click
        Me.Close()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' Queues the CTT_SXCAD1 command defined below instead of calling Mo_excel_1 directly.
        doc.SendStringToExecute("CTT_SXCAD1 ", True, False, False)
    End Sub
    <CommandMethod("CTT_SXCAD1")>
    Public Sub Mo_excel_1()
        Dim obj As New Active_main
        ' When the check returns False, the Active_main dialog is shown and no workbook is opened.
        If obj.Kiem_Tra_Ban_Quyen99 = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(obj)
        Else
            Dim assemblyPath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            Dim folder As String = Path.GetDirectoryName(assemblyPath)
            ' Adds a separator so the subfolder joins correctly, e.g. "C:\Plugins" becomes
            ' "C:\Plugins\CatThep\CatThep.xlsx".
            If (Microsoft.VisualBasic.Right(folder, 1) <> "\") Then folder &= "\"
            Dim fileName As String = folder & "CatThep\CatThep.xlsx"
            OpenShell(fileName)
        End If
    End Sub

    Private Sub btn_DongY_Click(sender As Object, e As EventArgs) Handles btn_DongY.Click
        Save_Data_text_CatThep()
        Me.Close()
    End Sub

    Private Sub btn_mac_dinh_Click(sender As Object, e As EventArgs) Handles btn_mac_dinh.Click
        Save_default_Ssetup_text_CatThep()
        Me.Close()
    End Sub
    Private Sub CatThepFrm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Open_Data_text_CatThep()
    End Sub
    Public Sub Save_Data_text_CatThep()
        Try
            Dim cachnoi_chong As String
            ' Only this exact text stores "2". Any other text, including empty, stores "1".
            If (PhuongAnCatThep.Text = "Tận dụng đoạn thừa") Then
                cachnoi_chong = "2"
            Else
                cachnoi_chong = "1"
            End If
            ' The order of these values is the file layout that Open_Data_text_CatThep reads back
            ' by index 0 to 3.
            Dim param() As String = {Lmax.Text, tyleL.Text, NoiChong.Text, cachnoi_chong}
            Dim settingsString As String = String.Join(Environment.NewLine, param)
            ' Write failures are shown in a message box, but btn_DongY_Click still closes the form
            ' afterwards.
            File.WriteAllText(FILE_PATH_CatThep, settingsString)
        Catch ex As System.Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, Me.Text, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        End Try
    End Sub

    Public Sub Open_Data_text_CatThep()
        Try
            If IO.File.Exists(FILE_PATH_CatThep) Then
                ' A file with fewer than four lines raises an exception here or below. The empty
                ' Catch swallows it, so the fields set before that point stay changed.
                Dim lines() As String = IO.File.ReadAllLines(FILE_PATH_CatThep)
                Lmax.Text = lines(0)
                tyleL.Text = lines(1)
                NoiChong.Text = lines(2)

                Dim st As String = lines(3)
                ' Any stored value other than "2" selects the other option.
                If st = "2" Then
                    PhuongAnCatThep.SelectedItem = "Tận dụng đoạn thừa"
                Else
                    PhuongAnCatThep.SelectedItem = "Không tận dụng đoạn thừa"
                End If
            Else
                Save_default_Ssetup_text_CatThep()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Save_default_Ssetup_text_CatThep()
        Try
            Lmax.Text = "11.7"
            tyleL.Text = "0.25"
            NoiChong.Text = "30"
            PhuongAnCatThep.SelectedItem = "Tận dụng đoạn thừa"

            ' These strings mirror the control values set above, with "2" encoding the selected
            ' option.
            Dim param() As String = {"11.7", "0.25", "30", "2"}
            Dim settingsString As String = String.Join(Environment.NewLine, param)
            File.WriteAllText(FILE_PATH_CatThep, settingsString)
        Catch ex As Exception
        End Try

    End Sub
End Class

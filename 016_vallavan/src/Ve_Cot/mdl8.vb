' Finds ccd.exe beside the running assembly and starts it, or runs the column-drawing workflow.
' The workflow loads page sizes into the dialog's combo box and shows the dialog modally. Unless
' it is cancelled, a drawing routine is chosen by the elevation-style setting, after a
' scale-specific dimension style is created.
Imports System.Windows.Forms
Imports System.IO
Imports System.Reflection
Namespace Ve_Cot
Public Class mdl8

    Public Sub New()

    End Sub

    Public Sub DocHelp()
        Dim StrFileApp As String = Assembly.GetExecutingAssembly().Location
        Dim StrFileDir As String = Path.GetDirectoryName(StrFileApp)
        ' A separator is appended only when the directory lacks one, so joining the file name
        ' still gives a valid path.
        If Right(StrFileDir, 1) <> "\" Then
            StrFileDir = StrFileDir & "\"
        End If
        Dim StrFile As String
        StrFile = StrFileDir & "ccd.exe"
        OpenShell(StrFile)

    End Sub


    Public Shared Sub rcc_draw_Columns(Optional ByVal QickDrawOpen As Boolean = False)
        Khoi_Tao_sxcad()

        ' Page sizes must be loaded first, because the combo box reads entries 1 to
        ' SYS_Config_Page_Num.
        Call Config_Load_Page_Size()
        'Tạo form
        Dim FrmMain As New frmDrawMain
        With FrmMain.cboPageSize
            .Items.Clear()
            Dim i As Integer
            For i = 1 To SYS_Config_Page_Num
                .Items.Add(SYS_Config_Page_Size(i).A_Label.Trim())
            Next
            ' An empty list keeps no selection.
            If .Items.Count > 0 Then
                .SelectedIndex = 0
            End If
        End With

        'Instantiate the new form
        FrmMain.QuickDrawing = QickDrawOpen
        Dim ret As DialogResult = FrmMain.ShowDialog()
        ' Any result other than Cancel proceeds to drawing.
        If ret <> DialogResult.Cancel Then
            Select Case SYS_Kieu_The_Hien_Mat_Dung
                Case TheHienMatDung.ThongThuong
                    ' The style name is the base name, a dot, then the scale. Only the combined
                    ' case also receives the scale and the quick-draw flag.
                    SYS_DIMSTYLE_SUBcc = SYS_DIM_STYLE & "." & SYS_Ti_Le_Mat_Dung
                    Create_Dim_Style_Subc(SYS_Ti_Le_Mat_Dung)
                    Draw_Column_Type1_ThongThuongs.Draw_Column_Type1_Ex()
                Case TheHienMatDung.NhaDan
                    SYS_DIMSTYLE_SUBcc = SYS_DIM_STYLE & "." & SYS_Ti_Le_Mat_Dung
                    Create_Dim_Style_Subc(SYS_Ti_Le_Mat_Dung)
                    Draw_Column_Type2_NhaDans.Draw_Column_Type2_Ex()
                Case TheHienMatDung.CombineBoth
                    SYS_DIMSTYLE_SUBcc = SYS_DIM_STYLE & "." & SYS_Ti_Le_Mat_Dung
                    Create_Dim_Style_Subc(SYS_Ti_Le_Mat_Dung)
                    Draw_Column_Type3s.Draw_Column_Type3_Ex(SYS_Ti_Le_Mat_Dung, QickDrawOpen)
            End Select
            ' Resets the current color so later entities follow their layer.
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("CECOLOR", "BYLAYER")
        End If
        FrmMain.Dispose()
    End Sub
End Class
End Namespace

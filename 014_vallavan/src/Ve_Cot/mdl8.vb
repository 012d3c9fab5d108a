' Provides the column drawing commands. rcc_draw shows a dialog whose result selects one of three
' paths: keep the loaded project, reopen it, or read columns from a plan. rcc_draw_import opens
' the project through Project_Openc and then hands off to rcc_draw_Columns. That routine prepares
' blocks and page sizes and waits for frmDrawMain to close. Only then does it read
' SYS_Kieu_The_Hien_Mat_Dung, create the elevation dimension style and run one of three column
' drawing routines.
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Ve_Cot
Public Class mdl8

    Sub New()
    End Sub

    ''' <summary>
    ''' Starts ccd.exe from the folder that holds the running assembly, so the executable must be
    ''' shipped beside the DLL.
    ''' </summary>
    Sub DocHelp()
        Dim dll_file As String = Assembly.GetExecutingAssembly().Location
        Dim dll_path As String = System.IO.Path.GetDirectoryName(dll_file)
        ' GetDirectoryName usually returns no trailing separator, but a drive root such as "C:\"
        ' already has one, so a backslash is added only when it is missing.
        If Right(dll_path, 1) <> "\" Then
            dll_path += "\"
        End If
        Dim strHelpPDF As String = dll_path & "ccd.exe"
        Process.Start(strHelpPDF)
    End Sub

    Sub VCOT_SXCAD()
        FRMS.frmMain.ShowDialog()
    End Sub

    Sub VCOT_Nhanh_SXCAD()
        rcc_draw_import(True, True)
    End Sub

    Sub rcc_draw()
        Dim ketNoi As New frmVeCotcmd
        Dim Result As DialogResult = ketNoi.ShowDialog
        ' OK draws from the project already loaded, Retry reopens it first, and Yes reads columns
        ' from a plan instead of drawing. Any other result only disposes the form.
        If ketNoi.DialogResult = Windows.Forms.DialogResult.OK Then
            rcc_draw_import(False)
        ElseIf ketNoi.DialogResult = Windows.Forms.DialogResult.Retry Then
            rcc_draw_import(True)
        ElseIf ketNoi.DialogResult = Windows.Forms.DialogResult.Yes Then
            ReadPlanColumns.ReadCols()
        End If
        ketNoi.Dispose()
    End Sub

    Sub rcc_draw_import(ByVal ReOpen As Boolean, Optional QickDrawOpen As Boolean = False)
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        '+ Doc file Excel, Ket noi CSDL
        Dim Opened As Boolean
        ' Drawing goes ahead only when Opened is True after Project_Openc; ReOpen is passed
        ' through unchanged.
        Project_Openc(Opened, ReOpen)
        If Opened Then rcc_draw_Columns(QickDrawOpen)

        Dim SYS_SAY_HELLO As String = "SYS_SAY_HELLO"
        ed.WriteMessage(vbLf & SYS_SAY_HELLO)

    End Sub

    ''' <summary>
    ''' QickDrawOpen reaches both the form's QuickDrawing flag and, for the combined view,
    ''' Draw_Column_Type3_Ex.
    ''' </summary>
    Shared Sub rcc_draw_Columns(Optional QickDrawOpen As Boolean = False)
        '- kiem tra du lieu cot
        Khoi_Tao_Block_From_Template()
        Config_Load_Page_Size()
        Dim vDrawingForm As New frmDrawMain
        With vDrawingForm.cboPageSize
            .Items.Clear()
            ' Page sizes are 1-based up to SYS_Config_Page_Num; with none loaded the combo stays
            ' empty and nothing is selected.
            For i As Integer = 1 To SYS_Config_Page_Num
                .Items.Add(SYS_Config_Page_Size(i).A_Label.Trim)
            Next
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With

        If QickDrawOpen Then
            vDrawingForm.QuickDrawing = True
        Else
            vDrawingForm.QuickDrawing = False
        End If

        ' Any close other than Cancel draws, so a form that returns something besides OK still
        ' triggers drawing.
        If vDrawingForm.ShowDialog <> Windows.Forms.DialogResult.Cancel Then
            '- Ve du thong tin cot
            Select Case SYS_Kieu_The_Hien_Mat_Dung
                Case TheHienMatDung.ThongThuong
                    ' Every branch sets the style name before calling Create_Dim_Style_Subc; a
                    ' scale of 50 gives "S.DIM25.50".
                    SYS_DIMSTYLE_SUBcc = "S.DIM25." & SYS_Ti_Le_Mat_Dung
                    Create_Dim_Style_Subc(SYS_Ti_Le_Mat_Dung)
                    Draw_Column_Type1_ThongThuongs.Draw_Column_Type1_Ex()
                Case TheHienMatDung.NhaDan
                    SYS_DIMSTYLE_SUBcc = "S.DIM25." & SYS_Ti_Le_Mat_Dung
                    Create_Dim_Style_Subc(SYS_Ti_Le_Mat_Dung)
                    Draw_Column_Type2_NhaDans.Draw_Column_Type2_Ex()
                Case TheHienMatDung.CombineBoth
                    SYS_DIMSTYLE_SUBcc = "S.DIM25." & SYS_Ti_Le_Mat_Dung
                    Create_Dim_Style_Subc(SYS_Ti_Le_Mat_Dung)
                    Draw_Column_Type3s.Draw_Column_Type3_Ex(QickDrawOpen)
            End Select
            ' Runs whenever the form was not cancelled, even if no Case matched, so the current
            ' color returns to BYLAYER after any drawing.
            Core.Application.SetSystemVariable("CECOLOR", "BYLAYER")
        End If
        vDrawingForm.Dispose()

    End Sub

End Class


End Namespace

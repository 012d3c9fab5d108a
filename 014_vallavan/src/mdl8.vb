' Registers two AutoCAD commands. The first starts ccd.exe from the folder holding the loaded
' assembly. The second runs only if bNew is True after Project_Openc and SYS_GET_OUTc is not set,
' fills the main form's page-size list from the loaded configuration, shows the form, then draws a
' column in the style held in SYS_Kieu_The_Hien_Mat_Dung.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO
Imports System.Reflection
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Public Class mdl8

    <CommandMethod("CCD1_VALLAVAN")> _
    Public Sub DocHelp()
        Dim assPath As String
        assPath = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim folderName As String = System.IO.Path.GetDirectoryName(assPath)
        ' A trailing backslash is added only when missing, so "C:\Tools" becomes "C:\Tools\" and a
        ' root such as "C:\" is left alone.
        If Right(folderName, 1) <> "\" Then
            folderName = folderName & "\"
        End If

        Dim docFile As String = folderName & "ccd.exe"
        System.Diagnostics.Process.Start(docFile)
    End Sub


    <CommandMethod("VCOT1_VALLAVAN")> _
    Public Sub rcc_draw()

        Dim ed As Editor
        ed = AcadApp.DocumentManager.MdiActiveDocument.Editor

        Dim bNew As Boolean

        Project_Openc(bNew)
        If bNew = False Then GoTo L0

        Khoi_Tao_Moi_Truong_Do_Hoac()
        If SYS_GET_OUTc Then GoTo L0

        '1) Programming path !!!
        Config_Load_Page_Size()

        Dim frmM As frmMain
        frmM = New frmMain
        With frmM.cboPageSize
            .Items.Clear()
            ' Page sizes are read from index 1; a count of zero leaves the list empty with nothing
            ' selected.
            For i As Integer = 1 To SYS_Config_Page_Num
                .Items.Add(SYS_Config_Page_Size(i).A_Label.Trim)
            Next
            If .Items.Count > 0 Then .SelectedIndex = 0
        End With

        '2) Interface active
        Dim dlgResult As Windows.Forms.DialogResult = frmM.ShowDialog()
        frmM.Dispose()
        ' Only Cancel ends the command here; any other result goes on to drawing.
        If dlgResult = Windows.Forms.DialogResult.Cancel Then GoTo L0
        ' Values other than 1 or 2 draw nothing but still reset CECOLOR.
        Select Case SYS_Kieu_The_Hien_Mat_Dung
            Case 1
                SYS_Chieu_Dai_Noi_Thep = 40
                'Column-Size: V1 + V2 + 2V3 + 3V4 + V5 + 2V6 TYPE V1
                'Column-Chiu-nen CO CON BU type1
                Draw_Column_Type1_Ex()
            Case 2
                SYS_Chieu_Dai_Noi_Thep = 30
                SYS_Vi_Tri_Noi_Thep = 2
                ' For a scale of 50 the style name is "S.DIM25.50".
                SYS_DIMSTYLE_SUBcc = "S.DIM25." & SYS_Ti_Le_Mat_Dung
                Create_Dim_Style_Subc(SYS_Ti_Le_Mat_Dung)
                Draw_Column_Type2_Ex()
        End Select

        AcadApp.SetSystemVariable("CECOLOR", "BYLAYER")
' Every early exit lands here, so the closing message always prints.
L0:
        ed.WriteMessage(vbLf & "vallaVan - Thanks for using!")
    End Sub

End Class

' Defines two AutoCAD commands. CCD1_SXCAD launches ccd.exe from the folder holding the loaded
' assembly. VCOT1_SXCAD opens a column project, initialises the drawing settings, lets the user
' pick options in the main form, then draws column elevations in the chosen style. Every path
' through it ends by printing the closing message.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports sxcad.Module00

Imports sxcad.Module0
Imports sxcad.Module1
Imports sxcad.Module2
Imports sxcad.Module3
Imports vallavan.vallavan
Imports sxcad.frmDesignBeam_ThrustCode
Imports System.Math
Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Windows.Forms

Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application


Public Class mdl8
    <CommandMethod("CCD1_SXCAD")>
    Public Sub DocHelp()
        ' The executable is looked up beside this assembly, not in the current working folder.
        Dim exePath As String = System.Reflection.Assembly.GetExecutingAssembly.Location
        Dim thefolder As String = Path.GetDirectoryName(exePath)
        If Right(thefolder, 1) <> "\" Then thefolder = thefolder & "\"
        Dim theFileName As String = thefolder & "ccd.exe"
        OpenShell(theFileName)
    End Sub

    <CommandMethod("VCOT1_SXCAD")>
    Public Sub rcc_draw()
        Dim Open_Done As Boolean
        Dim ed As Editor = acadApp.DocumentManager.MdiActiveDocument.Editor

        mdl3.Project_Openc(Open_Done)

        ' When the project did not open, nothing is drawn, but control still falls through to the
        ' closing message.
        If Open_Done = False Then

        Else

            Call Khoi_Tao_sxcad()
            ' A set SYS_GET_OUTc after initialisation jumps straight to the closing message
            ' without showing the form.
            If SYS_GET_OUTc Then GoTo Buoc_Ket_Thuc

            Call mdl3.Config_Load_Page_Size()

            Dim frmMain As frmMain = New frmMain
            With frmMain.cboPageSize
                Dim tIndex As Integer
                .Items.Clear()
                ' Page sizes are 1-based; the combo lists their trimmed labels and preselects the
                ' first one when any exist.
                For tIndex = 1 To SYS_Config_Page_Num
                    .Items.Add(SYS_Config_Page_Size(tIndex).A_Label.Trim)
                Next tIndex
                If .Items.Count > 0 Then .SelectedIndex = 0
            End With
            Dim Main_Form_Result As DialogResult = frmMain.ShowDialog
            ' The dialog result is kept before Dispose, so a cancel can still skip the drawing
            ' afterwards.
            frmMain.Dispose()
            If Main_Form_Result = DialogResult.Cancel Then GoTo Buoc_Ket_Thuc

            ' Style 1 draws with a lap length of 40; style 2 uses 30, lap position 2 and a
            ' dimension style named from the scale, so a scale of 50 gives SDIM25.50, created
            ' before drawing; any other value draws nothing.
            Select Case SYS_Kieu_The_Hien_Mat_Dung
                Case 1
                    SYS_Chieu_Dai_Noi_Thep = 40
                    Draw_Column_Type1_Ex()
                Case 2
                    SYS_Chieu_Dai_Noi_Thep = 30
                    SYS_Vi_Tri_Noi_Thep = 2
                    SYS_DIMSTYLE_SUBcc = "SDIM25." & SYS_Ti_Le_Mat_Dung
                    Call Create_Dim_Style_Subc(SYS_Ti_Le_Mat_Dung)
                    Draw_Column_Type2_Ex()
                Case Else
            End Select
            acadApp.SetSystemVariable("CECOLOR", "BYLAYER")
        End If
Buoc_Ket_Thuc:
        ed.WriteMessage(vbLf + "sxCAD - Thanks for using!")
    End Sub


End Class

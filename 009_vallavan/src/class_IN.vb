' Defines two AutoCAD commands: PLA_SXCAD fills a plot dialog's plotter, style-sheet and
' orientation controls from the loaded configuration and shows it modally, and VVI_SXCAD takes two
' picked points and draws a line between them on layer LA.IN.
Imports System.Runtime.InteropServices ' dllimport
Imports Autodesk.AutoCAD.Runtime
Public Class Class_IN
    Declare Sub acedTrans Lib "acad.exe" (ByVal point() As Double, ByVal fromRb As IntPtr, ByVal toRb As IntPtr, _
         ByVal disp As Int32, ByVal result() As Double)
    Friend Shared ps As Autodesk.AutoCAD.Windows.PaletteSet = Nothing
    <CommandMethod("PLA_SXCAD")> _
    Public Sub PlotCurrentLayout()
        Call Registry_Me_To_AutoAppload()
        ' Runs on every command call, so the SYS_Config_in values read below come from this load.
        Call Load_Config_in()
        Dim ed As Autodesk.AutoCAD.EditorInput.Editor
        With New main_in
            Dim A As ArrayList = Get_Ploter_List()
            Dim B As ArrayList = Get_Style_Sheet_List()
            With .cboPloter
                .Items.Clear()
                ' The 1-based counter is shifted back by one to read the zero-based ArrayList in
                ' order.
                For i As Integer = 1 To A.Count
                    .Items.Add(A.Item(i - 1))
                Next
            End With
            Call Form_Select_Combo_by_Item_in(.cboPloter, SYS_Config_in.A_Ploter.Trim)
            With .cboStyle_Sheet
                .Items.Clear()
                For i As Integer = 1 To B.Count
                    .Items.Add(B.Item(i - 1))
                Next
                ' Preselects the first sheet before the saved name is looked up, which needs at
                ' least one style sheet.
                .SelectedIndex = 0
            End With
            Call Form_Select_Combo_by_Item_in(.cboStyle_Sheet, SYS_Config_in.C_Style_Sheet.Trim)
            ' Any orientation ID other than these three leaves every radio button as the form set
            ' it.
            Select Case SYS_Config_in.D_Huong_Kho_Giay
                Case SYS_ID_HUONG_KHO_GIAY_01_AUTO
                    .radORIEN_Auto.Checked = True
                Case SYS_ID_HUONG_KHO_GIAY_02_0
                    .radORIEN_0.Checked = True
                Case SYS_ID_HUONG_KHO_GIAY_03_90
                    .radORIEN_90.Checked = True
            End Select
            ' Blocks until the dialog closes, and the form is disposed right after.
            .ShowDialog()
            .Dispose()
        End With
        ed = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Editor
        ed.WriteMessage(vbLf & "sxCAD - Thanks for using!")
    End Sub

    <CommandMethod("VVI_SXCAD")> _
    Public Sub Ve_Vung_In()
        Dim ada As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument
        Dim P1 As Autodesk.AutoCAD.Geometry.Point3d = Get_Point_In(vbLf & "Chọn điểm đầu: ")
        ' The flag stops the command before any layer or line is made.
        If SYS_GET_OUT_in Then Exit Sub
        Dim P2 As Autodesk.AutoCAD.Geometry.Point3d = Get_Point_2(vbLf & "Chọn điểm cuối: ", P1)
        If SYS_GET_OUT_in Then Exit Sub
        Call Create_Ploter_Layer()
        ' Only X and Y go through, as Decimal, so both points' Z is dropped.
        Call Add_Line_in(CDec(P1.X), CDec(P1.Y), CDec(P2.X), CDec(P2.Y), "LA.IN")
    End Sub


End Class

' Provides two AutoCAD commands for a plotting tool. PLA_SXCAD_CU first registers the module for
' autoload and loads the saved configuration. It then fills a dialog with the plotter and
' style-sheet lists and marks the configured choices. After the modal dialog closes, it prints a
' closing message. VVI_SXCAD asks for two points and draws a line between them on layer "LA.IN".
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput

Public Class Class_IN

#Region "Circle"
    Public Declare Sub acedTrans Lib "acad.exe" ( _
   ByVal point As Double(), _
   ByVal fromRb As IntPtr, _
   ByVal toRb As IntPtr, _
       ByVal disp As Int32, _
   ByVal result As Double())
#End Region

    ''' main Palletset
    Friend Shared ps As Autodesk.AutoCAD.Windows.PaletteSet = Nothing

#Region "Main Form"
    <Autodesk.AutoCAD.Runtime.CommandMethod("PLA_SXCAD_CU")>
    Public Sub PlotCurrentLayout()
        ' Config at first
        vallavan.Registry_Me_To_AutoAppload()
        ' Configuration must be loaded before the form is filled, because every preselection below
        ' reads SYS_Config_in.
        vallavan.Load_Config_in()
        Dim frmAdd_Tab As New vallavan.main_in()
        Dim als_A_Ploters As ArrayList = vallavan.Get_Ploter_List()
        Dim als_C_Style_Sheet As ArrayList = vallavan.Get_Style_Sheet_List()

        With frmAdd_Tab
            ' 0101 -- Care - A_Ploters
            .cboPloter.Items.Clear()
            ' The loop runs i from 1 to Count and reads index i - 1, copying every plotter in list
            ' order; an empty list adds nothing.
            For i As Integer = 1 To als_A_Ploters.Count
                .cboPloter.Items.Add(als_A_Ploters(i - 1))
            Next
            vallavan.Form_Select_Combo_by_Item_in(.cboPloter, vallavan.SYS_Config_in.A_Ploter.Trim)
            ' 0102 -- Style Sheet
            .cboStyle_Sheet.Items.Clear()
            For i As Integer = 1 To als_C_Style_Sheet.Count
                .cboStyle_Sheet.Items.Add(als_C_Style_Sheet(i - 1))
            Next
            ' The first style sheet is selected before the configured one is searched for.
            .cboStyle_Sheet.SelectedIndex = 0
            vallavan.Form_Select_Combo_by_Item_in(.cboStyle_Sheet, vallavan.SYS_Config_in.C_Style_Sheet.Trim)
            '0103 Ktra Huong kho giay
            Select Case vallavan.SYS_Config_in.D_Huong_Kho_Giay
                Case vallavan.SYS_ID_HUONG_KHO_GIAY_01_AUTO
                    .radORIEN_Auto.Checked = True
                Case vallavan.SYS_ID_HUONG_KHO_GIAY_02_0
                    .radORIEN_0.Checked = True
                Case vallavan.SYS_ID_HUONG_KHO_GIAY_03_90
                    .radORIEN_90.Checked = True
            End Select

            ' ShowDialog blocks until the form closes, so the form is disposed only after the user
            ' has finished with it.
            .ShowDialog()
            .Dispose()
        End With
        ' Thanks for using
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ed.WriteMessage(vbLf + "sxCAD - Thanks for using!")
    End Sub
#End Region

    <Autodesk.AutoCAD.Runtime.CommandMethod("VVI_SXCAD")>
    Public Sub Ve_Vung_In()
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument

        Dim pt0 As Point3d = vallavan.Get_Point_In(vbLf & "Chọn điểm đầu: ")
        ' SYS_GET_OUT_in is checked after each prompt, so a cancelled pick ends the command before
        ' the layer is created or anything is drawn.
        If vallavan.SYS_GET_OUT_in = True Then Exit Sub
        Dim pt1 As Point3d = vallavan.Get_Point_2(vbLf & "Chọn điểm cuối: ", pt0)
        If vallavan.SYS_GET_OUT_in = True Then Exit Sub

        vallavan.Create_Ploter_Layer()

        ' Only X and Y are passed, converted to Decimal, so Z is dropped.
        vallavan.Add_Line_in(CDec(pt0.X), CDec(pt0.Y), CDec(pt1.X), CDec(pt1.Y), "LA.IN")


    End Sub


End Class

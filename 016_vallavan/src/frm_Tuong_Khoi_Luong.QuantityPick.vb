' Handles the quantity button: the user picks drawing objects, TongHopKLTuong totals them while
' the document is locked, and any non-empty result is passed to Lay_khoi_luong_MB.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Office.Interop
Imports ExcelDataReader
Imports Microsoft.Office.Interop.Excel

Imports Microsoft.Office.Interop.Excel.XlMSApplication
Imports Microsoft.Office.Interop.Excel.XlBuiltInFunction
Imports Microsoft.Office.Interop.Excel.XlChartType
Imports System.ComponentModel
Imports Microsoft.Office.Interop.Excel.XlSheetType
Imports Microsoft.Office.Interop.Excel.XlChartLocation
Imports Microsoft.Office.Interop.Excel.XlAxisType
Imports System.Windows.Automation
Imports Autodesk.AutoCAD.Windows
Imports Microsoft
Imports Microsoft.Office
Imports Microsoft.Web.WebView2.Wpf
Imports Newtonsoft.Json

Imports System.Net.Http
Imports System.Net.Http.Headers

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong


Partial Public Class frm_Tuong_Khoi_Luong
    Inherits System.Windows.Forms.Form

    Sub btn_lay_khoi_luong_Click(sender As Object, e As EventArgs) Handles btn_lay_khoi_luong.Click

        Dim ed = Curs.Editor

        ' The type pattern is a comma-separated wildcard list, so it matches names containing DIM,
        ' names ending in LINE (for example LWPOLYLINE), and INSERT block references.
        Dim Objects = Mat_Bang_Dam.EDs.Select(ed, 0, "*dim*,*line,INSERT")
        ' An empty selection returns before any lock is taken, so nothing is totalled.
        If Objects.Count = 0 Then Exit Sub
        ' Both calls below run inside this lock, and the Using block releases it even if one of
        ' them throws.
        Using Curs.Document.LockDocument()
            Dim tong = TongHopKLTuong(Objects, False)
            ' An empty total skips the output step entirely.
            If tong.Count > 0 Then
                Lay_khoi_luong_MB(tong)
            End If
        End Using
    End Sub
End Class

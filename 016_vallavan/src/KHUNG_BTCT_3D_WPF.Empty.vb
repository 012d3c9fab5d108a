Imports System.Text.Json
Imports vallavan.KHUNG_BTCT_3D
Imports Microsoft.Web.WebView2.Core
Imports System.Windows.Forms
Imports ExcelDataReader
Imports System.Net.Mime.MediaTypeNames
Imports vallavan.Mat_Bang_Cot
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices

Partial Public Class KHUNG_BTCT_3D_WPF
    Inherits System.Windows.Window

End Class

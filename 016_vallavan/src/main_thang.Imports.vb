Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Office.Interop.Excel
Imports Acd = Autodesk.AutoCAD.DatabaseServices
Imports acApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports System.Data.OleDb
Imports ExcelDataReader
Imports System.Reflection.Emit
Imports System.Threading.Thread
Imports System.Net.Dns
Imports System.Net.WebRequestMethods
Imports System.Windows
Imports System.ComponentModel
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.BoundaryRepresentation
Imports Autodesk.AutoCAD.DatabaseServices.Filters
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports System.Collections.Concurrent
Partial Public Class main_thang
    Inherits System.Windows.Forms.Form
#Region "Designer layout"
#End Region
End Class

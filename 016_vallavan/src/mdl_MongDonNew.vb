Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Customization.CB
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.Windows
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.VisualBasic.FileIO
Imports OfficeOpenXml
Imports OfficeOpenXml.Table
Imports System.Security.Cryptography.X509Certificates
Imports vallavan.AcadHelpers
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong
Imports vallavan.Xdatas 
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Application
Partial Module mdl_MongDonNew

End Module

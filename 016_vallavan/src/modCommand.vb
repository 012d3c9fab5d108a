Imports vallavan.AcadHelpers
Imports Newtonsoft.Json.Linq

Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Colors
Imports vallavan.thuvienchung
Imports vallavan.ExcelHelpers
Imports vallavan.Mat_Bang_Tuong

Public Partial Class modCommand
    Partial Class ModQuery
    End Class
End Class

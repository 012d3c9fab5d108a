' Holds one public string constant; as a Module member it is reachable unqualified throughout the
' project.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Module mdl_Khoi_Luong_Be_phot
    Public Const APP_XDATA_BE_PHOT As String = "BE_PHOT"
End Module

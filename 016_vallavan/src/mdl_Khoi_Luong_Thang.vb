' Holds a string constant and one shared mutable string field.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports AcApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json
Module mdl_Khoi_Luong_Thang
    Public Const APP_XDATA_THANG_BO As String = "THANG_BO"
    ''' <summary>
    ''' Public module field: any code can overwrite it, and it starts as Nothing.
    ''' </summary>
    Public txtGiaTri As String
End Module

' Holds a public, writable application-name string that is used as an XData key.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Imports talvoVik.TCLcomlib


Module mdl_mong_coc
    Public APP_XDATA_MONG_COC As String = "MONGCOC_VALLAVAN"
End Module

' Shared settings for the panel-in-place commands: a registry key path, application and
' extended-data names, a window caption, and the layer names used to tag labels, outlines, full
' panels and regions. Vie checks the stored language setting.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.SymbolTables
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Namespace Panel_in_place
Module Defs
    Public Const kpath = "vallaVan\\PIP"
    Public AppName As String = "vallaVan"
    Public xName As String = "vallaVan.PIP"
    Public Caption As String = "Shop Ốp / Lát | vallaVan"
    Public Const LSTT = "vallaVan.PIP.TEXT.STT"
    Public Const LS = "vallaVan.PIP.TEXT.S"
    Public Const LText = "vallaVan.PIP.TEXT"
    Public Const LPline = "vallaVan.PIP.PAN.PLINE"
    Public Const LPanFull = "vallaVan.PIP.PAN.FULL"
    Public Const LPanFull1 = "vallaVan.PIP.PAN.FULL1"
    Public Const LPanFull2 = "vallaVan.PIP.PAN.FULL2"
    Public Const LPanRegion = "vallaVan.PIP.Region"

    ''' <summary>
    ''' True only when the object returned by Regs.Get equals the string "VIE"; Object.Equals also
    ''' copes with a Nothing result.
    ''' </summary>
    Public Function Vie() As Boolean
        Return Object.Equals(Regs.Get(kpath, "Language", "VIE", Nothing), "VIE")
    End Function
End Module
End Namespace

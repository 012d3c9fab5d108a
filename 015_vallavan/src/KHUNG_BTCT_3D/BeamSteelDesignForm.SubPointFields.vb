' Declares Friend WithEvents fields on the partial WPF window class for two Border controls, a
' TextBlock and four Buttons, so any of their events can be bound with Handles clauses in this
' class.
Imports sxCAD2015_2024.sxEXT
Imports vallavan.KHUNG_BTCT_3D.MOD_GEN
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace KHUNG_BTCT_3D
Partial Public Class BeamSteelDesignForm
    Inherits System.Windows.Window

    Friend WithEvents picSTI_Distr_Type As System.Windows.Controls.Border
    Friend WithEvents picSTI_Type As System.Windows.Controls.Border
    Friend WithEvents lblSUB_H As System.Windows.Controls.TextBlock
    ''' <summary>
    ''' Because the field is WithEvents, assigning it another Button moves any Handles-bound
    ''' handlers to the new control.
    ''' </summary>
    Friend WithEvents butSUB_Add As System.Windows.Controls.Button
    Friend WithEvents butSUB_Mod As System.Windows.Controls.Button
    Friend WithEvents butSUB_Del As System.Windows.Controls.Button
    Friend WithEvents butSUB_Clear As System.Windows.Controls.Button

End Class
End Namespace

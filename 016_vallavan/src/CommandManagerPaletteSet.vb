' Registers the SXCAD_QL AutoCAD command, which shows a dockable palette hosting the WPF command
' manager control. The palette and control are built only on the first run and kept in shared
' fields, so later runs reuse them.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Drawing

Public Class CommandManagerPaletteSet
    Const GuidPalette As String = "{C7E3A291-4F85-4D9A-B6CE-1234567890AB}"

    Private Shared _palette As PaletteSet
    Private Shared _control As CommandManagerPaletteWPF

    <CommandMethod("SXCAD_QL")>
    Public Shared Sub ShowCommandManager()
        If _palette Is Nothing Then
            _palette = New PaletteSet("Quản lý Lệnh sxCAD", "SXCAD_QL_Palette", New Guid(GuidPalette))
            _palette.Style = PaletteSetStyles.ShowPropertiesMenu Or PaletteSetStyles.ShowAutoHideButton Or PaletteSetStyles.ShowCloseButton
            _palette.MinimumSize = New Size(300, 500)
            _palette.DockEnabled = DockSides.Right Or DockSides.Left

            _control = New CommandManagerPaletteWPF()

            _palette.AddVisual("Lệnh sxCAD", _control)
        End If
        ' This is set on every run so that a closed palette reappears.
        _palette.Visible = True
    End Sub
End Class

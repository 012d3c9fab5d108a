' Opens a single dockable palette for the MHE_VALLAVAN command. The two WPF views are created
' before the palette because the palette constructor adds those shared instances as its tabs.
' GetBuffer hands callers the shared buffer of the export view.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports Autodesk.AutoCAD.ApplicationServices


Namespace ETABS
Public Class EtabsCommands

    Public Shared _PaletteSet As EtabsPaletteSet
    Public Shared _EtabsExportWPF As EtabsExportWPF
    Public Shared _TaiTrongWPF As TaiTrongWPF
    <CommandMethod("MHE_VALLAVAN")>
    Public Shared Sub ShowEtabsPalette()
        If _EtabsExportWPF Is Nothing Then
            _EtabsExportWPF = New EtabsExportWPF
        End If
        If _TaiTrongWPF Is Nothing Then
            _TaiTrongWPF = New TaiTrongWPF
        End If
        If _PaletteSet Is Nothing Then
            _PaletteSet = New EtabsPaletteSet()
        End If

        _PaletteSet.Visible = True
    End Sub
    Public Shared Function GetBuffer() As EtabsBuffer
        If _EtabsExportWPF IsNot Nothing Then
            Return _EtabsExportWPF.SharedBuffer
        End If
        ' Before the command has run, callers get a fresh empty buffer, and nothing written to it
        ' is kept.
        Return New EtabsBuffer() ' fallback nếu chưa khởi tạo
    End Function
End Class
End Namespace

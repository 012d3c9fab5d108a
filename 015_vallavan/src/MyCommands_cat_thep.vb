Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows

Public Class MyCommands_cat_thep
    Public Shared _CatThepPaletteSet As cmd_palettes
    Public Shared _CatThepWPF As CatThepWPF
    ''' <summary>
    ''' Typing this command creates the palette on first use and shows it again on later runs.
    ''' </summary>
    <CommandMethod("CTT_VALLAVAN")>
    Public Shared Sub Cautao_tuong_cmd()

        Khoi_Tao_sxcad()

        ' Check if a CatThepWPF object already exists
        If _CatThepWPF Is Nothing Then
            _CatThepWPF = New CatThepWPF()
        End If

        ' Check if a PaletteSet object already exists
        If _CatThepPaletteSet Is Nothing Then
            ' The palette is built only once per session; later runs reuse it and just make it
            ' visible.
            _CatThepPaletteSet = New cmd_palettes()
        End If

        ' Hiển thị palette
        _CatThepPaletteSet.Visible = True
    End Sub

End Class

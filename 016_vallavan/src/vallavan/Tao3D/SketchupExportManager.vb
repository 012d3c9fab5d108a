Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Global.vallavan.Tao3D
''' <summary>
''' "Xuất SketchUp" of the 3D palette: the picked 3D solids are copied into a new drawing file, which
''' SketchUp imports.
''' </summary>
Public Class SketchupExportManager
    Public Shared Sub ExportSelectedToDWG()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim selOpts As New PromptSelectionOptions()
        selOpts.MessageForAdding = vbLf & "Chọn các 3D Solid để xuất qua SketchUp: "
        Dim selRes = ed.GetSelection(selOpts, New SelectionFilter({New TypedValue(0, "3DSOLID")}))
        If selRes.Status <> PromptStatus.OK Then Return

        Dim dlg As New Microsoft.Win32.SaveFileDialog()
        dlg.Filter = "DWG Files (*.dwg)|*.dwg"
        dlg.Title = "Lưu file cho SketchUp (.dwg)"
        dlg.FileName = "sxCAD_MoHinh3D.dwg"
        If Not dlg.ShowDialog() Then Return

        Using target As New Database(True, True)
            doc.Database.WblockCloneObjects(New ObjectIdCollection(selRes.Value.GetObjectIds()),
                SymbolUtilityServices.GetBlockModelSpaceId(target), New IdMapping(), DuplicateRecordCloning.Ignore, False)
            target.SaveAs(dlg.FileName, DwgVersion.Current)
        End Using
        ed.WriteMessage(vbLf & $"Đã xuất {selRes.Value.Count} khối 3D: {dlg.FileName}")
    End Sub
End Class
End Namespace

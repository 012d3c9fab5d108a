Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Newtonsoft.Json

Namespace Global.vallavan.Tao3D
''' <summary>
''' "Xuất Revit" of the 3D palette: one MeshExportData a picked 3D solid (its layer as type, its
''' storey from the palette's story list, its box, volume and side formwork), written as a JSON list.
''' </summary>
Public Class RevitExportManager
    Public Shared Sub ExportSelectedToJson()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim selOpts As New PromptSelectionOptions()
        selOpts.MessageForAdding = vbLf & "Chọn các 3D Solid để xuất qua Revit: "
        Dim selRes = ed.GetSelection(selOpts, New SelectionFilter({New TypedValue(0, "3DSOLID")}))
        If selRes.Status <> PromptStatus.OK Then Return

        Dim dlg As New Microsoft.Win32.SaveFileDialog()
        dlg.Filter = "JSON Files (*.json)|*.json"
        dlg.Title = "Lưu file Revit (.json)"
        dlg.FileName = "sxCAD_MoHinhRevit.json"
        If Not dlg.ShowDialog() Then Return

        File.WriteAllText(dlg.FileName, JsonConvert.SerializeObject(ReadMeshes(selRes.Value.GetObjectIds()), Formatting.Indented))
        ed.WriteMessage(vbLf & $"Đã xuất {selRes.Value.Count} khối 3D: {dlg.FileName}")
    End Sub

    ''' <summary>
    ''' The solids as MeshExportData. A solid's storey is the highest one whose elevation is at or
    ''' below its base; with no story list every solid is on "Tầng 1" at 0.
    ''' </summary>
    Public Shared Function ReadMeshes(ids As IEnumerable(Of ObjectId)) As List(Of MeshExportData)
        Dim stories = TangZManager.LoadTangZ()
        Dim result As New List(Of MeshExportData)
        Using tr = ids.First().Database.TransactionManager.StartTransaction()
            For Each id In ids
                Dim so = TryCast(tr.GetObject(id, OpenMode.ForRead), Solid3d)
                If so Is Nothing Then Continue For
                Dim ext = so.GeometricExtents
                Dim m As New MeshExportData With {
                    .TypeKey = so.Layer, .ElementName = id.Handle.ToString(), .LevelName = "Tầng 1",
                    .CenterX = (ext.MinPoint.X + ext.MaxPoint.X) / 2, .CenterY = (ext.MinPoint.Y + ext.MaxPoint.Y) / 2,
                    .CenterZ = (ext.MinPoint.Z + ext.MaxPoint.Z) / 2, .WidthX = ext.MaxPoint.X - ext.MinPoint.X,
                    .WidthY = ext.MaxPoint.Y - ext.MinPoint.Y, .HeightZ = ext.MaxPoint.Z - ext.MinPoint.Z,
                    .Volume = so.MassProperties.Volume}
                m.FormworkArea = 2 * (m.WidthX + m.WidthY) * m.HeightZ
                For Each st In stories
                    Dim z As Double
                    If Double.TryParse(st.CaoDo, z) AndAlso z <= ext.MinPoint.Z AndAlso z >= m.LevelElevation Then
                        m.LevelElevation = z
                        m.LevelName = "Tầng " & st.STT
                    End If
                Next
                result.Add(m)
            Next
            tr.Commit()
        End Using
        Return result
    End Function
End Class
End Namespace

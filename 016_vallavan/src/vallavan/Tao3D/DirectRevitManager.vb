Imports System.IO
Imports Autodesk.AutoCAD.DatabaseServices
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Global.vallavan.Tao3D
''' <summary>
''' "Xuất 2D Revit" of the 3D palette: gathers, over one or more runs, the chosen stories as levels and
''' the plan's grid axes into the model that the Revit add-in imports (.srvt: Levels, Grids, Elements);
''' "Làm lại" empties it, "Lưu" writes it.
''' </summary>
Public Class DirectRevitManager
    Public Shared Data As JObject = NewData()

    Private Shared Function NewData() As JObject
        Return New JObject From {{"Levels", New JArray()}, {"Grids", New JArray()}, {"Elements", New JArray()}}
    End Function

    ''' <summary>Adds the stories (TangItem) not added yet as levels, and the axes of the drawing not added yet.</summary>
    Public Shared Sub Export2D_ToJSON(vt As Integer, stories As List(Of Object))
        Dim levels = CType(Data("Levels"), JArray)
        For Each st As TangItem In stories.OfType(Of TangItem)()
            Dim name = "Tầng " & st.STT
            If levels.Any(Function(l) CStr(l("Name")) = name) Then Continue For
            Dim z As Double
            Double.TryParse(st.CaoDo, z)
            levels.Add(New JObject From {{"Name", name}, {"Z", z}})
        Next
        Dim grids = CType(Data("Grids"), JArray)
        For Each g In Mat_Bang_Dam.GridInfor.GetGrids()
            Dim p1 = g.CenterLine.StartPoint, p2 = g.CenterLine.EndPoint
            If grids.Any(Function(x) CDbl(x("X1")) = p1.X AndAlso CDbl(x("Y1")) = p1.Y AndAlso CDbl(x("X2")) = p2.X AndAlso CDbl(x("Y2")) = p2.Y) Then Continue For
            grids.Add(New JObject From {{"Name", g.Name}, {"X1", p1.X}, {"Y1", p1.Y}, {"X2", p2.X}, {"Y2", p2.Y}})
        Next
        Mat_Bang_Dam.EDs.Princ($"Revit 2D: {levels.Count} tầng, {grids.Count} trục", "")
    End Sub

    Public Shared Sub ResetData()
        Data = NewData()
    End Sub

    Public Shared Sub SaveDataToJSON()
        Dim dlg As New Microsoft.Win32.SaveFileDialog()
        dlg.Filter = "sxCAD Revit (*.srvt)|*.srvt"
        dlg.Title = "Lưu file Revit (.srvt)"
        dlg.FileName = "sxCAD_MatBang.srvt"
        If Not dlg.ShowDialog() Then Return
        File.WriteAllText(dlg.FileName, Data.ToString(Formatting.Indented))
    End Sub
End Class
End Namespace

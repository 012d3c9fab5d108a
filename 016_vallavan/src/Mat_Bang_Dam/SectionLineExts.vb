Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' Đường cắt mặt cắt dầm (CreateMCDSection): tâm đường cắt và mặt bằng thép lớp trên chứa nó.
''' </summary>
Public Module SectionLineExts
    ''' <summary>Trung điểm của đường cắt.</summary>
    <Extension()>
    Public Function Center(ln As Line) As Point3d
        Return ln.StartPoint + (ln.EndPoint - ln.StartPoint) * 0.5
    End Function

    ''' <summary>True khi điểm nằm trong một mặt bằng thép lớp trên / miền trên của bản vẽ.</summary>
    <Extension()>
    Public Function inDia(pt As Point3d) As Boolean
        Dim ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Return Mat_Bang_Dam.PlanExtensions.GetPlans(ed, Nothing).Any(Function(p) p.IsUp AndAlso p.Contains(pt))
    End Function
End Module

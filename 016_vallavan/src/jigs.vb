' Wraps Editor.Drag around a CopyJig so the user can drag a set of objects to a new point. The two
' variants differ only in whether a base point is set on the prompt.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Module Jigs

    ''' <summary>
    ''' On OK the picked point is written back into basePoint, and on a keyword the keyword string
    ''' goes to retkword. Any other status leaves both untouched, and the status is returned either
    ''' way.
    ''' </summary>
    Public Function JigTranslation(ByVal source As DBObjectCollection,
                                   ByRef basePoint As Point3d,
                                   ByVal kword As String,
                                   ByRef retkword As String,
                                   ByVal mes As String) As PromptStatus
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim rez As PromptStatus = PromptStatus.None

        ' An empty mes falls back to a default prompt.
        Dim jap_pso As New JigPromptPointOptions(If(mes <> "", mes, vbLf & "Specify a point"))
        ' The incoming basePoint serves as the prompt's base point, so the cursor shows a
        ' rubber-band line from it.
        jap_pso.UseBasePoint = True
        jap_pso.BasePoint = basePoint
        ' Keywords are added only when kword is non-empty.
        If Not String.IsNullOrEmpty(kword) Then
            Panel_in_place.Vars.AddKword(jap_pso.Keywords, kword, False)
        End If

        Dim pvp As New CopyJig(source, jap_pso)

        Dim rez_pss As PromptResult = ed.Drag(pvp)
        rez = rez_pss.Status

        If rez_pss.Status = PromptStatus.OK Then
            basePoint = pvp.dragPoint
        ElseIf rez_pss.Status = PromptStatus.Keyword Then
            retkword = rez_pss.StringResult
        End If
        Return rez
    End Function
    ''' <summary>
    ''' Same flow as JigTranslation, but basePoint is never read and is written only on OK, so the
    ''' prompt has no base point.
    ''' </summary>
    Public Function JigTranslationWithoutBasePoint(ByVal source As DBObjectCollection,
                                                   ByRef basePoint As Point3d,
                                                   ByVal kword As String,
                                                   ByRef retkword As String,
                                                   ByVal mes As String) As PromptStatus
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim rez As PromptStatus = PromptStatus.None

        Dim jap_pso As New JigPromptPointOptions(If(mes <> "", mes, vbLf & "Specify a point"))
        jap_pso.UseBasePoint = False
        If Not String.IsNullOrEmpty(kword) Then
            Panel_in_place.Vars.AddKword(jap_pso.Keywords, kword, False)
        End If

        Dim pvp As New CopyJig(source, jap_pso)

        Dim rez_pss As PromptResult = ed.Drag(pvp)
        rez = rez_pss.Status

        If rez_pss.Status = PromptStatus.OK Then
            basePoint = pvp.dragPoint
        ElseIf rez_pss.Status = PromptStatus.Keyword Then
            retkword = rez_pss.StringResult
        End If
        Return rez
    End Function
End Module

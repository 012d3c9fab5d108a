' Wraps the editor's drag prompt around CopyJig so callers can have the user place a set of
' objects by picking a point, with or without a rubber-band line from a base point, and with
' optional keywords.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Module Jigs
    Public Function JigTranslation(ByVal source As DBObjectCollection, ByRef basePoint As Point3d, ByVal kword As String, ByRef retkword As String, ByVal mes As String) As PromptStatus
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' Stays Other unless a point is picked, so a keyword answer returns Other with the keyword
        ' placed in retkword, and a cancel also returns Other with basePoint unchanged.
        Dim rets As PromptStatus = PromptStatus.Other
        Dim options As JigPromptPointOptions
        options = New JigPromptPointOptions(If(mes = "", vbLf & "Specify a point", mes))
        ' The base point both anchors the prompt's rubber-band line and, through ByRef, receives
        ' the picked point on success.
        options.UseBasePoint = True
        options.BasePoint = basePoint
        If Not String.IsNullOrEmpty(kword) Then Panel_in_place.Vars.AddKword(options.Keywords, kword)
        Dim jig As CopyJig = New CopyJig(source, options)
        Dim res As PromptResult = ed.Drag(jig)
        If res.Status = PromptStatus.OK Then
            basePoint = jig.dragPoint
            rets = res.Status
        ElseIf res.Status = PromptStatus.Keyword Then
            retkword = res.StringResult
        End If
        Return rets
    End Function

    Public Function JigTranslationWithoutBasePoint(ByVal source As DBObjectCollection, ByRef basePoint As Point3d, ByVal kword As String, ByRef retkword As String, ByVal mes As String) As PromptStatus
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim rets As PromptStatus = PromptStatus.Other
        Dim options As JigPromptPointOptions
        options = New JigPromptPointOptions(If(mes = "", vbLf & "Specify a point", mes))
        ' Same flow as JigTranslation but without a base point, so basePoint serves only as an
        ' output and its incoming value is ignored.
        options.UseBasePoint = False
        If Not String.IsNullOrEmpty(kword) Then Panel_in_place.Vars.AddKword(options.Keywords, kword)
        Dim jig As CopyJig = New CopyJig(source, options)
        Dim res As PromptResult = ed.Drag(jig)
        If res.Status = PromptStatus.OK Then
            basePoint = jig.dragPoint
            rets = res.Status
        ElseIf res.Status = PromptStatus.Keyword Then
            retkword = res.StringResult
        End If
        Return rets
    End Function

End Module

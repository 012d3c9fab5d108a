' Lets the user drag a set of entities to a new point through CopyJig and the editor's Drag,
' optionally offering space-separated keywords at the prompt. Both entry points build the same
' prompt options and differ only in whether a rubber-band line from a base point is shown. Both
' report the picked point or keyword through ByRef arguments.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry


Namespace Tao_Thep
Module Jigs


    Function JigTranslation(source As DBObjectCollection, ByRef basePoint As Point3d, kword As String, ByRef retkword As String, mes As String) As PromptStatus
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim result As PromptStatus = PromptStatus.None
        ' An empty message, or Nothing (which VB compares equal to ""), falls back to the default
        ' prompt.
        Dim jpo As New JigPromptPointOptions(If(mes = "", vbLf & "Specify a point", mes)) With {
            .UseBasePoint = True,
            .BasePoint = basePoint
        }
        AddKeywords(jpo, kword)
        Dim jg As New CopyJig(source, jpo)
        Dim prp As PromptResult = ed.Drag(jg)
        ' basePoint is overwritten with the dragged point only on OK. On a keyword, the word goes
        ' to retkword and the function still returns None, as it does for a cancel. Callers must
        ' therefore check retkword to tell a keyword from a cancel.
        If prp.Status = PromptStatus.OK Then
            basePoint = jg.dragPoint
            result = prp.Status
        Else
            If prp.Status = PromptStatus.Keyword Then
                retkword = prp.StringResult
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' The incoming basePoint is never read here; it only receives the picked point.
    ''' </summary>
    Function JigTranslationWithoutBasePoint(source As DBObjectCollection, ByRef basePoint As Point3d, kword As String, ByRef retkword As String, mes As String) As PromptStatus
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim result As PromptStatus = PromptStatus.None
        Dim jpo As New JigPromptPointOptions(If(mes = "", vbLf & "Specify a point", mes)) With {
            .UseBasePoint = False
        }
        AddKeywords(jpo, kword)
        Dim jg As New CopyJig(source, jpo)
        Dim prp As PromptResult = ed.Drag(jg)
        If prp.Status = PromptStatus.OK Then
            basePoint = jg.dragPoint
            result = prp.Status
        Else
            If prp.Status = PromptStatus.Keyword Then
                retkword = prp.StringResult
            End If
        End If
        Return result
    End Function

    Private Sub AddKeywords(jpo As JigPromptPointOptions, kword As String)
        If String.IsNullOrEmpty(kword) Then Return
        ' Keywords are split on spaces with empty entries dropped, so "Copy  Move" adds two
        ' keywords, and null or empty text adds none.
        For Each k As String In kword.Split(New Char() {" "c}, System.StringSplitOptions.RemoveEmptyEntries)
            jpo.Keywords.Add(k)
        Next
    End Sub

End Module
End Namespace

' Shortcuts to the active document's editor for selection, regeneration and command-line output.
' Selection calls take flat code/value argument lists, which ToSelectionFilter turns into a
' SelectionFilter. SelectAll or Select then returns the matching ids, or an empty list when the
' prompt does not succeed. Debug output through Princ depends on a developer flag read when the
' module initializes. WriteLine formats a value according to its runtime type.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports vallavan.Tao_Thep

Namespace Tao_Thep
Module EDs
    ''' <summary>
    ''' Both fields read the same "Developed" setting with the same default, and notdevelop holds
    ''' its negation, so they start as opposites.
    ''' </summary>
    Public notdevelop As Boolean = Not Regs.GetTrueFalse("", "Developed", False)
    Public isDeveloper As Boolean = Regs.GetTrueFalse("", "Developed", False)
    <Extension>
    Function SelectAll(ed As Editor, ParamArray pairs() As Object) As List(Of ObjectId)
        ' SelectAll filters the whole drawing without prompting, while Select below asks the user
        ' to pick with the same filter applied.
        Dim re As PromptSelectionResult = ed.SelectAll(ToSelectionFilter(pairs))
        If re.Status = PromptStatus.OK Then Return re.Value.GetObjectIds.ToList Else Return New List(Of ObjectId)
    End Function
    ''' <summary>
    ''' pairs is a flat list of code, value, code, value. An XDataStart code (-3) carries no value,
    ''' so i -= 1 makes the loop advance by one slot. For example, (0, "TEXT", -3, 1001, "APP")
    ''' gives three entries. A trailing unpaired element is skipped.
    ''' </summary>
    Private Function ToSelectionFilter(ByVal pairs() As Object) As SelectionFilter
        Dim l As New List(Of TypedValue)
        For i = 0 To pairs.Length - 1 - 1 Step 2
            If CInt(pairs(i)) = DxfCode.XDataStart Then
                l.Add(New TypedValue(CInt(pairs(i))))
                i -= 1
            Else
                l.Add(New TypedValue(CInt(pairs(i)), pairs(i + 1)))
            End If
        Next
        Return New SelectionFilter(l.ToArray)
    End Function
    <Extension>
    Public Function [Select](ed As Editor, ParamArray pairs() As Object) As List(Of ObjectId)
        ' Same filter rules as SelectAll, but the user picks interactively; a cancel gives an
        ' empty list rather than Nothing.
        Dim re As PromptSelectionResult = ed.GetSelection(ToSelectionFilter(pairs))
        If re.Status = PromptStatus.OK Then Return re.Value.GetObjectIds.ToList Else Return New List(Of ObjectId)
    End Function
    Public Sub Regen()
        Application.DocumentManager.MdiActiveDocument.Editor.Regen()
    End Sub
    Public Function DOC() As Autodesk.AutoCAD.ApplicationServices.Document
        Return Application.DocumentManager.MdiActiveDocument
    End Function
    Public Function ED() As Editor
        Return Application.DocumentManager.MdiActiveDocument.Editor
    End Function
    Public Sub Princ(o As Object, Optional name As String = "")
        ' Without the developer flag this does nothing, so calls can stay in place in normal use.
        If notdevelop Then Exit Sub
        WriteLine(o, name)
    End Sub
    Public Sub WriteLine(o As Object, Optional name As String = "")
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' Types are matched exactly, and o must not be Nothing because GetType is called on it.
        ' Each branch writes on a new line with an optional "name: " prefix.
        If o.GetType = GetType(Point3d) Then
            Dim point = CType(o, Point3d)
            ' Only X and Y are printed: a point (1, 2, 3) named "P" shows as "P: 1,2".
            ed.WriteMessage(vbLf & If(name <> "", name & ": ", "") & point.X.ToString & "," & point.Y.ToString)
        ElseIf o.GetType = GetType(Point3dCollection) Then
            Dim pointCollection = CType(o, Point3dCollection)
            If pointCollection IsNot Nothing Then
                ' Lặp qua từng phần tử trong mảng Point3dCollection
                For Each pt As Point3d In pointCollection
                    ' Xử lý từng phần tử (pt) ở đây
                    ed.WriteMessage(vbLf & If(name <> "", name & ": ", "") & pt.X.ToString & "," & pt.Y.ToString)
                Next
            End If

        ElseIf o.GetType = GetType(Integer) Then
            Dim pointCollection = CType(o, Integer)
            ed.WriteMessage(vbLf & If(name <> "", name & ": ", "") & pointCollection.ToString)
        ElseIf o.GetType = GetType(Double) Then
            Dim pointCollection = CType(o, Double)
            ed.WriteMessage(vbLf & If(name <> "", name & ": ", "") & pointCollection.ToString)
        ElseIf o.GetType = GetType(String) Then
            Dim pointCollection = CType(o, String)
            ed.WriteMessage(vbLf & If(name <> "", name & ": ", "") & pointCollection)
        Else
            ' Any other type, including Long or Single, falls back to ToString with an "(UnKnown
            ' Type)" suffix.
            ed.WriteMessage(vbLf & If(name <> "", name & ": ", "") & o.ToString & " (UnKnown Type)")
        End If
    End Sub
End Module
End Namespace

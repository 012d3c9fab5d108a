' Editor-side helpers for AutoCAD commands: text formatting of points and entities, filtered
' selection, and diagnostic messages on the active document's command line. Points are written as
' "X,Y" with Z dropped, and the Point3d formatters call each other, so every overload gives the
' same layout. The selection helpers turn a flat code/value ParamArray into a SelectionFilter
' through ToSelectionFilter and always return a list, which is empty when the prompt does not
' succeed. The Princ Sub sends its output through WriteLine and is switched off module-wide by the
' notdevelop field.
Imports ACSMGR
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports System.Windows

Namespace Mat_Bang_Dam
Public Module EDs
    ''' <summary>
    ''' Shared switch read by the Princ Sub: when True, Princ writes nothing, while WriteLine called
    ''' directly still writes.
    ''' </summary>
    Public notdevelop As Boolean = False
    Public isDeveloper As Boolean = True

    <System.Runtime.CompilerServices.Extension>
    Private Function CMDShortenName(name As String) As String
        Return "_." & name.[Rem]("CB_", "LB_", "BT_", "PT_", "CMD1", "CMD2", "CMD")
    End Function

#Region "To XY Point3d"
    <System.Runtime.CompilerServices.Extension>
    Public Function ToXY(pt As Point3d, ParamArray pts() As Point3d) As String
        ' Inside the lambda, Princ(x) binds to the Point3d function overload, which returns text,
        ' not to the Princ Sub that writes to the editor; an empty or Nothing ParamArray adds
        ' nothing.
        Return pt.X & "," & pt.Y & If(pts IsNot Nothing AndAlso pts.Length <> 0, " " & pts.ToString(" ", Function(x) Princ(x)), "")
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function ToXY(pts As Point3dCollection) As String
        ' Copies the collection into a list so the IEnumerable formatter can be used; the output
        ' matches the other ToXY overloads.
        Return pts.ToList.ToString(" ", Function(x) Princ(x))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ToXY(pts As IEnumerable(Of Point3d)) As String
        Return pts.ToString(" ", Function(x) Princ(x))
    End Function
#End Region


#Region "Princ Point3d"
    <System.Runtime.CompilerServices.Extension>
    Public Function Princ(pt As Point3d, ParamArray pts() As Point3d) As String
        Return pt.X & "," & pt.Y & If(pts IsNot Nothing AndAlso pts.Length <> 0, " " & pts.ToString(" ", Function(x) Princ(x)), "")
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function Princ(pts As IEnumerable(Of Point3d)) As String
        Return pts.ToString(" ", Function(x) Princ(x))
    End Function
#End Region


#Region "Thuoc tinh ENtity"
    <System.Runtime.CompilerServices.Extension>
    Public Function ToXY(ent As Entity) As String
        If ent Is Nothing Then
            Return ""
        End If
        Dim str As String = ent.ToString.Replace("Autodesk.AutoCAD.DatabaseServices.", "") & ": "

        ' Circle and Arc are tested before the general Curve case because both are curves; testing
        ' Curve first would lose the radius.
        Dim _circle = TryCast(ent, Circle)
        If _circle IsNot Nothing Then
            str &= ToXY(_circle.Center) & " Radius=" & _circle.Radius
        Else
            Dim _arc = TryCast(ent, Arc)
            If _arc IsNot Nothing Then
                str &= ToXY(_arc.StartPoint, _arc.MidPoint(), _arc.EndPoint) & " Radius=" & _arc.Radius
            Else
                Dim _curve = TryCast(ent, Curve)
                If _curve IsNot Nothing Then
                    str &= ToXY(_curve.StartPoint, _curve.MidPoint(), _curve.EndPoint)
                End If
            End If
        End If
        Return str
    End Function
#End Region

#Region "Selects Entities"

    <System.Runtime.CompilerServices.Extension>
    Private Function ToSelectionFilter(pairs() As Object) As SelectionFilter
        Dim fvals As New List(Of TypedValue)

        ' Pairs are flat code, value entries. An XDataStart code (-3) takes one slot alone, so
        ' stepping back one makes the next entry a code again. For example,
        ' {0,"LINE",-3,1001,"A"} gives (0,"LINE"), (-3), (1001,"A"). A trailing unpaired entry is
        ' never read.
        For i = 0 To pairs.Length - 1 - 1 Step 2
            If CInt(pairs(i)) = DxfCode.XDataStart Then

                fvals.Add(New TypedValue(CInt(pairs(i))))
                i -= 1
            Else
                fvals.Add(New TypedValue(CInt(pairs(i)), pairs(i + 1)))
            End If
        Next

        Return New SelectionFilter(fvals.ToArray)
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function SelectCrossingPolygon(ed As Editor, pts As Point3dCollection, ParamArray pairs() As Object) As List(Of ObjectId)

        If pts.Count > 3 Then

            If pts.Last.Dist2d(pts(0)) > 0.00001 Then
                pts.Add(pts(0))
            End If

            Dim _PromptSelectionResult As PromptSelectionResult = ed.SelectCrossingPolygon(pts, ToSelectionFilter(pairs))
            If _PromptSelectionResult.Status = PromptStatus.OK Then
                Return _PromptSelectionResult.Value.GetObjectIds.ToList
            End If
        End If

        Return New List(Of ObjectId)

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function SelectCrossingPolygon(ed As Editor, eds As Extents3d, ParamArray pairs() As Object) As List(Of ObjectId)
        Return SelectCrossingPolygon(ed, eds.CoordinatesFull.ToCollection, pairs)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function SelectAll(ed As Editor, ParamArray pairs() As Object) As List(Of ObjectId)
        Dim _PromptSelectionResult As PromptSelectionResult = ed.SelectAll(ToSelectionFilter(pairs))
        If _PromptSelectionResult.Status = PromptStatus.OK Then
            Return _PromptSelectionResult.Value.GetObjectIds.ToList
        End If
        Return New List(Of ObjectId)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function [Select](ed As Editor, ParamArray pairs() As Object) As List(Of ObjectId)
        Dim _PromptSelectionResult As PromptSelectionResult = ed.GetSelection(ToSelectionFilter(pairs))
        If _PromptSelectionResult.Status = PromptStatus.OK Then
            Return _PromptSelectionResult.Value.GetObjectIds.ToList
        End If
        Return New List(Of ObjectId)
    End Function


#End Region

#Region "End Code Model Extract"

    ''' <summary>
    ''' These three read MdiActiveDocument at each call, so they follow whichever drawing is active
    ''' at that moment and need one to be open.
    ''' </summary>
    Public Sub Regen()
        Core.Application.DocumentManager.MdiActiveDocument.Editor.Regen()
    End Sub
    Function DOC() As Document
        Return Core.Application.DocumentManager.MdiActiveDocument
    End Function

    Function ED() As Editor
        Return Core.Application.DocumentManager.MdiActiveDocument.Editor
    End Function

    ''' <summary>
    ''' Returns at once when notdevelop is True; otherwise it hands the value and label to
    ''' WriteLine.
    ''' </summary>
    Public Sub Princ(o As Object, Optional name As String = "")
        If notdevelop = True Then
            Exit Sub
        End If
        WriteLine(o, name)
    End Sub

    ''' <summary>
    ''' Writes each value on a new line in the active editor, with "name: " in front when name is
    ''' not empty; WriteLine(7, "n") writes "n: 7". A Point3dCollection writes one labelled X,Y line
    ''' per point. o must not be Nothing, because GetType is called on it first.
    ''' </summary>
    Public Sub WriteLine(o As Object, Optional name As String = "")
        Dim edt As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' Types are matched exactly with Is, so Single, Long, Point2d and subclasses fall through
        ' to the generic branch at the end.
        If o.GetType Is GetType(Point3d) Then
            Dim p As Point3d = CType(o, Point3d)
            edt.WriteMessage("" & vbLf & $"{If(name <> "", name & ": ", "")}" & p.X.ToString & "," & p.Y.ToString)
            Exit Sub
        End If
        If o.GetType Is GetType(Point3dCollection) Then
            Dim lp = TryCast(o, Point3dCollection)
            If lp IsNot Nothing Then
                For Each p As Point3d In lp
                    edt.WriteMessage("" & vbLf & $"{If(name <> "", name & ": ", "")}" & p.X.ToString & "," & p.Y.ToString)
                Next
            End If
            Exit Sub
        End If
        If o.GetType Is GetType(Integer) Then
            Dim n As Integer = o
            edt.WriteMessage("" & vbLf & $"{If(name <> "", name & ": ", "")}" & n.ToString)
            Exit Sub
        End If
        If o.GetType Is GetType(Double) Then
            Dim n As Double = o
            edt.WriteMessage("" & vbLf & $"{If(name <> "", name & ": ", "")}" & n.ToString)
            Exit Sub
        End If
        If o.GetType Is GetType(String) Then
            Dim n As String = o
            edt.WriteMessage("" & vbLf & $"{If(name <> "", name & ": ", "")}" & n)
            Exit Sub
        End If
        ' Any other type is written with its ToString and an "(UnKnown Type)" tag.
        edt.WriteMessage("" & vbLf & $"{If(name <> "", name & ": ", "")}" & o.ToString & " (UnKnown Type)")
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Public Async Sub RunCmdAsync(i As UIElement, Optional cmd As String = "")
        Dim docs As DocumentCollection = Core.Application.DocumentManager
        Dim activeDoc As Document = docs.MdiActiveDocument

        If activeDoc Is Nothing Then
            Exit Sub
        End If

        Dim docEditor As Editor = activeDoc.Editor

        ' The three False flags mean the document is not activated, an inactive document is not
        ' wrapped up and the command is not echoed. The string runs when AutoCAD next processes
        ' input, after this call has returned.
        activeDoc.SendStringToExecute(cmd, False, False, False)

    End Sub

#End Region

End Module
End Namespace

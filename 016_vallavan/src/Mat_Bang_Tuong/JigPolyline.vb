' Collects a list of points from the user with a polyline preview, offering undo, close, finish
' and reuse of the last successful list. GetPolylinePTS runs a loop that builds a fresh
' JigPolyline after each input. The list is shared by reference, so each jig's prompt and keywords
' reflect the points gathered so far. When a call ends with at least two points, the shared
' SuccessGetPTS keeps a copy, and the next call can offer it as "Last".
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal

Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Tuong

Public Class JigPolyline

Inherits DrawJig

''' <summary>
''' Shared by all calls. It holds a copy of the last list of two or more points, and "Last" returns
''' this list itself, not a copy.
''' </summary>
Public Shared SuccessGetPTS As New List(Of Point3d)

Public Shared Function GetPolylinePTS(ed As Editor, Optional needclosed As Boolean = False,
                                      Optional twopoints As Boolean = False) As List(Of Point3d)

    Dim pts As New List(Of Point3d)
    Dim jg As New JigPolyline(pts, needclosed)
    Dim resj As PromptResult = ed.Drag(jg)

    ' The loop ends on any status other than OK or Keyword, or when Close, finish or twopoints
    ' ends it.
    While resj.Status = PromptStatus.Keyword OrElse resj.Status = PromptStatus.OK

        If resj.Status = PromptStatus.Keyword Then
            If resj.StringResult = "Last" AndAlso SuccessGetPTS.Count > 1 Then
                Return SuccessGetPTS
            ElseIf resj.StringResult = "Undo" AndAlso pts.Count > 0 Then
                pts.RemoveAt(pts.Count - 1)
            ElseIf resj.StringResult = "Close" AndAlso pts.Count > 1 Then
                pts.Add(pts(0))
                Exit While
            ElseIf resj.StringResult.ToUpper().Contains("finish".ToUpper()) Then
                Exit While
            ElseIf resj.StringResult = "Select" Then

            End If
        ElseIf resj.Status = PromptStatus.OK Then
            pts.Add(jg.dragPoint)
            If pts.Count > 1 Then _
                ed.WriteMessage(vbLf & "Last length is " & pts.Last.DistanceTo(pts(pts.Count - 2)).ToString("0.###"))
        End If

        ' With twopoints set, the second accepted point ends input.
        If twopoints AndAlso pts.Count > 1 Then Exit While

        jg = New JigPolyline(pts, needclosed)
        resj = ed.Drag(jg)
    End While
    ' A copy is stored so that later edits to the returned list cannot change the remembered one.
    If pts.Count > 1 Then SuccessGetPTS = New List(Of Point3d)(pts)
    Return pts

End Function


Public dragPoint, basePoint As Point3d
Dim pts As New List(Of Point3d)
Dim moptions As JigPromptPointOptions
Dim needtoclose As Boolean = False

Sub DrawPLine(geo As GraphicsInterface.WorldGeometry, ParamArray pts() As Point3d)

    Using pline As Polyline = FromVertexs(pts)
        pline.ColorIndex = 9
        geo.Draw(pline)
    End Using

End Sub

Public Shared Function FromVertexs(ParamArray pts() As Point3d) As Polyline
    Dim pl As Polyline = Nothing
    If pts.Length > 1 Then
        pl = New Polyline
        Dim cnt As Int32 = 0
        For Each _pt In pts
            ' Increment returns the new count and the second argument reads it minus one, so the
            ' index is the old count. With cnt at 0 it returns 1, cnt - 1 is 0 and the vertex goes
            ' to index 0, then 1, 2 and so on.
            pl.AddVertexAt(Math.Min(System.Threading.Interlocked.Increment(cnt), cnt - 1), New Point2d(_pt.X, _pt.Y), 0, 0, 0)
        Next
    End If
    Return pl
End Function

Public Sub New(_pts As List(Of Point3d), Optional _needtoclose As Boolean = False)

    MyBase.New()
    needtoclose = _needtoclose
    pts = _pts
    ' The prompt text and keywords depend on how many points already exist. With none, it offers
    ' Select, plus Last when a previous list exists. With one or more, it adds Undo and draws a
    ' rubber band from the last point. With more than two, it adds finish as the default and Close
    ' when closing is requested.
    moptions = New JigPromptPointOptions(If(pts.Count = 0, vbLf & "Specify start point", vbLf & "Specify next point or "))
    moptions.UserInputControls = UserInputControls.NullResponseAccepted

    If pts.Count > 0 Then
        moptions.BasePoint = pts.Last
        moptions.UseBasePoint = True
        moptions.Keywords.Add("Undo")
        If pts.Count > 2 Then
            If needtoclose Then moptions.Keywords.Add("Close")

            moptions.Keywords.Add("finish")
            moptions.Keywords.Default = "finish"
        End If
    Else
        moptions.Keywords.Add("Select")
        moptions.Keywords.Default = "Select"
        If SuccessGetPTS.Count > 1 Then _
            moptions.Keywords.Add("Last")
    End If

End Sub

Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus

    Dim res As PromptPointResult = prompts.AcquirePoint(moptions)
    If res.Status <> PromptStatus.OK Then
        ' Any non-OK point result is reported as Cancel, and dragPoint keeps its last value.
        Return SamplerStatus.Cancel
    End If
    dragPoint = res.Value
    Return SamplerStatus.OK

End Function

Protected Overrides Function WorldDraw(draw As GraphicsInterface.WorldDraw) As Boolean
    Dim geo As GraphicsInterface.WorldGeometry = draw.Geometry
    If geo IsNot Nothing Then
        If pts.Count > 1 Then
            DrawPLine(geo, pts.ToArray())
            ' With closing requested and at least two points, a second segment shows the closing
            ' edge from the first point to the cursor.
            If needtoclose Then _
                DrawPLine(geo, pts.First, dragPoint)
        End If
        If pts.Count > 0 Then
            DrawPLine(geo, pts.Last, dragPoint)
        End If
    End If
    Return True
End Function

End Class

End Namespace

' Lets the user pick a viewing side of a segment by dragging. A magenta copy of the segment is
' drawn, together with two connector lines that carry arrowheads on whichever side of the segment
' the cursor is on. GetDirectionalPoint builds the jig, runs Editor.Drag and copies the last
' sampled point out only on OK. Sampler records each cursor position, and WorldDraw redraws from
' it using the direction vectors and entities made once in the constructor.
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam

Public Class JigViewSide : Inherits DrawJig
    Public Mid As Boolean = False, Left As Boolean = False, Right As Boolean = False
    Public Startpt As Point3d, Endpt As Point3d
    Public dragPoint As Point3d

    Dim moptions As JigPromptPointOptions
    Dim C0 As Curve = Nothing, V0, V90, V09 As Vector3d
    Public LN0 As Line, AR As Polyline
    ''' <summary>
    ''' Returns the drag status and leaves pt unchanged unless that status is OK. The temporary
    ''' curve, line and arrowhead are never added to a database, so they are disposed here after the
    ''' drag.
    ''' </summary>
    Public Shared Function GetDirectionalPoint(start As Point3d, endpt As Point3d, ByRef pt As Point3d) As Autodesk.AutoCAD.EditorInput.PromptStatus
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor


        Dim options As New JigPromptPointOptions(vbLf & "Xác định hướng nhìn")
        options.UserInputControls = UserInputControls.Accept3dCoordinates Or UserInputControls.NullResponseAccepted
        Dim myJig As New JigViewSide(start, endpt, options)


        Dim result As Autodesk.AutoCAD.EditorInput.PromptResult = ed.Drag(myJig)
            If result.Status = PromptStatus.OK Then
                pt = myJig.dragPoint
            End If
        myJig.C0.Dispose()
        myJig.LN0.Dispose()
        myJig.AR.Dispose()
        Return result.Status
    End Function
    ''' <summary>
    ''' V0 is the unit direction from start to end, and V90 and V09 are its perpendiculars turned a
    ''' quarter-turn counterclockwise and clockwise about Z.
    ''' </summary>
    Public Sub New(ByVal start As Point3d, endp As Point3d, options As JigPromptPointOptions)
        moptions = options
        Startpt = start
        Endpt = endp
        C0 = New Line(start, endp)
        V0 = start.GetVectorTo(endp).GetNormal
        V90 = V0.RotateBy(Math.PI / 2, Vector3d.ZAxis)
        V09 = V0.RotateBy(-Math.PI / 2, Vector3d.ZAxis)
        LN0 = New Line(start, endp)
        LN0.ColorIndex = 6
        ' Builds an arrowhead triangle with its tip at the origin and its base 500 units back
        ' along -X, 300 units wide. It stays at the origin and is placed by the model transforms
        ' in WorldDraw.
        AR = Mat_Bang_Dam.Curves.FromVertexs(Point3d.Origin, Point3d.Origin.Move(-500, 150, 0), Point3d.Origin.Move(-500, -150, 0))
        AR.ColorIndex = 6
        AR.Closed = True
    End Sub
    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        Try
            Dim g = draw.Geometry
            If g IsNot Nothing Then
                g.Draw(LN0)
                ' Projects the cursor onto C0 extended beyond its ends, so d is the cursor's
                ' offset from the segment's line. Below 0.1, only the segment is drawn.
                Dim pt As Point3d = dragPoint.GetClosestPointTo(C0, True)
                Dim d = dragPoint.Dist2d(pt)
                If d > 0.1 Then
                    ' The side is chosen by checking which unit perpendicular, added to the start
                    ' point, lies closer to the cursor. Example: start (0,0), end (1000,0) and
                    ' cursor (300,200) give d = 200, V = (0,1), pt1 = (0,200) and pt2 =
                    ' (1000,200).
                    Dim V = If(dragPoint.Dist2d(C0.StartPoint + V90) < dragPoint.Dist2d(C0.StartPoint + V09), V90, V09)
                    Dim pt1 = C0.StartPoint + V * d
                    Dim pt2 = C0.EndPoint + V * d
                    Using LN1 As New Line(pt1, C0.StartPoint)
                        LN1.ColorIndex = 6
                        g.Draw(LN1)
                        ' Maps the arrowhead's X axis onto the direction from the segment out to
                        ' pt1 and its Y axis onto V0, so the tip sits on pt1 and the body points
                        ' back toward the segment. Each push is matched by the pop after drawing.
                        g.PushModelTransform(Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis,
                                                             Vector3d.YAxis, Vector3d.ZAxis, pt1, LN1.EndPoint.GetVectorTo(LN1.StartPoint).GetNormal, V0, Vector3d.ZAxis))
                        g.Draw(AR)
                        g.PopModelTransform()
                        ' The same temporary line is reused for the end-side connector instead of
                        ' allocating a second one.
                        LN1.StartPoint = pt2
                        LN1.EndPoint = C0.EndPoint
                        g.Draw(LN1)
                        g.PushModelTransform(Matrix3d.AlignCoordinateSystem(Point3d.Origin, Vector3d.XAxis,
                                                             Vector3d.YAxis, Vector3d.ZAxis, pt2, LN1.EndPoint.GetVectorTo(LN1.StartPoint).GetNormal, V0, Vector3d.ZAxis))
                        g.Draw(AR)
                        g.PopModelTransform()
                    End Using

                End If
            End If
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            EDs.WriteLine(ex.Message, "")
        End Try

        Return True
    End Function
    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim promptPointresult As PromptPointResult
        promptPointresult = prompts.AcquirePoint(moptions)
        ' Any non-OK status, including an empty Enter, cancels the drag, so GetDirectionalPoint
        ' then leaves pt untouched.
        If promptPointresult.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        Else
            dragPoint = promptPointresult.Value
            Return SamplerStatus.OK
        End If
    End Function
End Class

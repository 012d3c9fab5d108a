' Finds curves in a selection that overlap one another, and then erases, reports and marks them.
' CheckOverride is the entry point. It calls FindOverride with a 1-unit contact tolerance and a
' 3-unit step, then asks or tells the user about the result. FindOverride opens the curves for
' write and pairs each curve with the first nearby curve that IsOverrideTo accepts in either
' direction. IsLieOn then decides whether one curve of the pair is wholly contained in the other.
' Contained curves are erased or reported, partial overlaps are reported as a pair, and the marker
' points gathered along the way are drawn as transient graphics.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Module CheckOverrides
    ''' <summary>
    ''' Returns True when overlaps remain to be handled. Without forcestop, answering No returns
    ''' False, while Yes or Cancel returns True. With forcestop, the user is only informed and True
    ''' is returned. No overlap returns False.
    ''' </summary>
    Public Function CheckOverride(pcvids As List(Of ObjectId), Optional forcestop As Boolean = False, Optional delete As Boolean = True, Optional markup As Boolean = True) As Boolean
        Dim rs = FindOverride(pcvids, 1, 3, delete, markup)
        If rs.Count > 0 Then
            If Not forcestop Then
                If System.Windows.MessageBox.Show("Tìm thấy [" & rs.Count & "] đối tượng chồng nhau. Bạn có muốn kiểm tra lại hay không?", "Chương trình Mặt bằng dầm", System.Windows.MessageBoxButton.YesNoCancel) = System.Windows.MessageBoxResult.No Then
                    Return False
                End If
            Else
                System.Windows.MessageBox.Show("Tìm thấy [" & rs.Count & "] đối tượng chồng nhau. Bạn vui lòng kiểm tra lại trước khi thực hiện?", "Chương trình Mặt bằng dầm", System.Windows.MessageBoxButton.OK)
                Return True
            End If

            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' The delete and markup flags also mutate the caller's list: every erased curve's id is
    ''' removed from pcvids. The result lists ids that still need checking and is empty when nothing
    ''' overlaps.
    ''' </summary>
    Private Function FindOverride(pcvids As List(Of ObjectId),
                                  tol As Double, tol2 As Double,
                                  delete As Boolean, Optional markup As Boolean = True) As List(Of ObjectId)

        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database


        Dim rObjectIds As New List(Of ObjectId)
        Using tr = db.TransactionManager.StartTransaction
            ' Curves are opened ForWrite because Erase may be called on them later in this same
            ' transaction; a predicate on Length > 5 is passed to ToList.
            Dim cvs = pcvids.ToList(Of Curve)(tr, OpenMode.ForWrite, Function(x) x.Length > 5)
            Dim objects As New List(Of Entity)
            Dim points As New List(Of Point3d)
            For Each cv As Curve In cvs
                ' Curves erased earlier in this loop are skipped, and the candidate filter below
                ' also ignores them, so a discarded duplicate is never matched twice.
                If cv.IsErased Then Continue For
                ' The candidate must have an end within 5 units of cv, or cv an end within 5 of
                ' it. It must also share a stretch with cv by IsOverrideTo in either direction, so
                ' two curves that only cross or touch are not paired.
                Dim cvji = cvs.Where(Function(x) Not x.IsErased AndAlso (
                                                        x.StartPoint.MinDist(cv) < 5 OrElse
                                                        x.EndPoint.MinDist(cv) < 5 OrElse
                                                        cv.StartPoint.MinDist(x) < 5 OrElse
                                                        cv.EndPoint.MinDist(x) < 5
                                                        )
                                                  ).FirstOrDefault(Function(x) x <> cv AndAlso (
                                                                       IsOverrideTo(x, cv, tol, tol2) OrElse
                                                                       IsOverrideTo(cv, x, tol, tol2)
                                                                   ))
                If cvji Is Nothing Then Continue For

                If delete Then
                    ' Containment is tested cv-in-cvji first. For a 100-long line lying inside a
                    ' 300-long line, only the short one is erased, and the long one survives to be
                    ' compared with later curves.
                    If IsLieOn(cv, cvji, 3) Then
                        cv.Erase(True)
                        pcvids.Remove(cv.ObjectId)
                        cv.Highlight()
                        objects.Add(cv)
                        points.Add({cv.StartPoint, cv.EndPoint})
                    ElseIf IsLieOn(cvji, cv, 3) Then
                        objects.Add(cvji)
                        cvji.Erase(True)
                        cvji.Highlight()
                        pcvids.Remove(cvji.ObjectId)
                        points.Add({cvji.StartPoint, cvji.EndPoint})
                    Else
                        ' For a partial overlap, only the vertices of each curve lying within 3 of
                        ' the other are kept as markers, and both ids are reported.
                        points.Add(cv.Coordinates.ToList.Where(Function(x) cvji.MinDist(x) < 3))
                        points.Add(cvji.Coordinates.ToList.Where(Function(x) cv.MinDist(x) < 3))
                        rObjectIds.AddIfs(cv.ObjectId, cvji.ObjectId)
                        cv.Highlight()
                        cvji.Highlight()
                    End If

                Else
                    ' Without delete, the contained curve is only reported and highlighted, so the
                    ' same containment logic decides what the caller sees.
                    If IsLieOn(cv, cvji, 3) Then
                        rObjectIds.AddIfs(cv.ObjectId)
                        objects.Add(cv)
                        cv.Highlight()
                        points.Add({cv.StartPoint, cv.EndPoint})

                    ElseIf IsLieOn(cvji, cv, 3) Then
                        rObjectIds.AddIfs(cvji.ObjectId)
                        objects.Add(cvji)
                        cvji.Highlight()
                        points.Add({cvji.StartPoint, cvji.EndPoint})
                    Else
                        cv.Highlight()
                        cvji.Highlight()
                        points.Add(cv.Coordinates.ToList.Where(Function(x) cvji.MinDist(x) < 3))
                        points.Add(cvji.Coordinates.ToList.Where(Function(x) cv.MinDist(x) < 3))
                        rObjectIds.AddIfs(cv.ObjectId, cvji.ObjectId)
                    End If
                End If

            Next
            If markup Then
                If points.Any Then
                    ' Color is set on the type rather than the instance, giving ACI index 1 to the
                    ' markers drawn here. The markers are drawn as highlight-mode transients, and
                    ' clearing is tied to the listed commands.
                    MarkupOverrides.Color = Autodesk.AutoCAD.Colors.Color.FromColorIndex(Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 1)
                    With New MarkupOverrides(points, 0.01, 50, 500)
                        .ClearWhenMode = MarkupOverrides.ClearWhen.Specify
                        .ClearCommands.Add({"P1", "REGEN"})
                        .TransientDrawingMode = Autodesk.AutoCAD.GraphicsInterface.TransientDrawingMode.Highlight
                        .Draw()
                    End With
                End If
            End If
            ' Erasures only persist because the transaction commits; the markers are drawn before
            ' that.
            tr.Commit()
        End Using

        Return rObjectIds
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function IsMatch3Points(cv As Curve, othercv As Curve, Optional tol As Double = 0.001) As Boolean
        If cv.StartPoint.MinDist(othercv) > tol Then Return False
        If cv.EndPoint.MinDist(othercv) > tol Then Return False
        If cv.MidPoint.MinDist(othercv) > tol Then Return False
        Return True
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function IsLieOn(cv As Curve, othercv As Curve, Optional tol As Double = 0.001) As Boolean

        If Not (cv.StartPoint.MinDist(othercv) <= tol AndAlso cv.EndPoint.MinDist(othercv) <= tol) Then Return False
        If cv.MidPoint.MinDist(othercv) > tol Then Return False
        If TypeOf cv Is Line Then Return True
        Dim ps = cv.GetParameterAtPoint(cv.StartPoint)
        Dim pe = cv.EndParam
        ' For a polyline, whole parameters are vertices. With EndParam 3, p runs 0..2, testing
        ' vertices 0, 1, 2 and segment midpoints 0.5, 1.5, 2.5.
        For p As Integer = CInt(Math.Ceiling(ps)) To CInt(pe - 1)
            If cv.GetPointAtParameter(p).MinDist(othercv) > tol Then Return False
            If cv.GetPointAtParameter(0.5 + p).MinDist(othercv) > tol Then Return False
        Next
        Return True
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function IsOverrideTo(cv As Curve, thatcv As Curve, Optional tol As Double = 1.0E-03, Optional delta As Double = 0.01) As Boolean
        For Each p0 As Point3d In cv.Coordinates
            If p0.MinDist(thatcv).Eq(0, tol) Then
                Dim param As Double = cv.GetDistAtPoint(p0.GetClosestPointTo(cv))
                ' Steps forward from a vertex at the start of cv and backward from any other
                ' vertex. With delta 3, a vertex at distance 0 checks distance 3, and one at 100
                ' checks 97, which keeps the sample on the curve.
                param = If(param.Eq(0, delta + 0.00001), param + delta, param - delta)
                Dim p = cv.GetPointAtDist(param)
                If p.MinDist(thatcv).Eq(0, tol) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
End Module
End Namespace

' Builds AutoCAD annotation entities for beam section drawings: a section cut marker along a given
' line, and leader-and-bubble labels that show a steel region's DKT and KHT block attribute values
' at a point. Each function draws through shared helpers (DrawLine, DrawPolyline, CreatText,
' DrawCirle) inside a transaction and collects the results in a list that it returns. Any
' exception is written to the editor instead of being thrown. The label functions lay their
' geometry out at a base size where text height is 62.5, then scale the whole list about the
' anchor point by height/62.5, so the caller's height becomes the final text height. Only the cut
' marker is grouped here; label entities go back to the caller as a plain list.
Imports System.Net.Mime.MediaTypeNames
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Windows
Imports info.lundin.math
Imports Microsoft.Data.Analysis
Imports Microsoft.Office.Interop
Imports vallavan.Mat_Bang_Dam.MatCatDam

Namespace Mat_Bang_Dam
Partial Public Module CmdTaoMatCatDams

    ''' <summary>
    ''' Draws a section mark on ln: a hidden line between the two ends, a 600-long polyline stub at
    ''' each end, and sectionName at height 300 beside each stub, then groups them under "MC".
    ''' phuongX picks the horizontal layout; otherwise the layout is vertical. Both layouts step
    ''' inward from StartPoint in the positive direction and from EndPoint in the negative one, so
    ''' the stubs sit on the line only when StartPoint has the smaller X (horizontal) or the smaller
    ''' Y (vertical).
    ''' </summary>
    Function CreateLineMC(acDoc As Document, ln As Line, sectionName As String, Optional phuongX As Boolean = False) As List(Of Entity)
        Dim ed = acDoc.Editor()
        Dim db = acDoc.Database()

        Dim entities As New List(Of Entity)

        Try

            Using tr = db.TransactionManager.StartTransaction()

                If phuongX = True Then
                    ' Example: a line from (0,0) to (5000,0) gives a hidden segment from 600 to
                    ' 4400, which leaves the first and last 600 for the stubs drawn next.
                    entities.Add(MatCatDam.DrawLine(acDoc, New Point3d(ln.StartPoint.X + 600, ln.StartPoint.Y, 0), New Point3d(ln.EndPoint.X - 600, ln.EndPoint.Y, 0),
                                8, LA_KHAC, 10, eLineType.HIDDEN).ConverToEntity())

                    entities.Add(DrawPolyline(acDoc, New Point3d(ln.StartPoint.X, ln.StartPoint.Y, 0), New Point3d(ln.StartPoint.X + 600, ln.StartPoint.Y, 0),
                                256, LA_MC, 20))

                    entities.Add(DrawPolyline(acDoc, New Point3d(ln.EndPoint.X, ln.EndPoint.Y, 0), New Point3d(ln.EndPoint.X - 600, ln.EndPoint.Y, 0),
                                256, LA_MC, 20))

                    ' Each label is centred 300 in from its line end and 300 above it, which
                    ' places it over the middle of the 600 stub.
                    entities.Add(CreatText(acDoc, sectionName, 300, New Point3d(ln.StartPoint.X + 300, ln.StartPoint.Y + 300, 0), 0.7,
                                   256, LA_TEXT, AttachmentPoint.MiddleCenter))
                    entities.Add(CreatText(acDoc, sectionName, 300, New Point3d(ln.EndPoint.X - 300, ln.EndPoint.Y + 300, 0), 0.7,
                                   256, LA_TEXT, AttachmentPoint.MiddleCenter))

                    ' Collects the ids of all five entities added above into one group named MC.
                    CreatGroup(entities.ConverToObjectIdCollection(), "MC")

                Else
                    entities.Add(MatCatDam.DrawLine(acDoc, New Point3d(ln.StartPoint.X, ln.StartPoint.Y + 600, 0), New Point3d(ln.EndPoint.X, ln.EndPoint.Y - 600, 0),
                                8, LA_KHAC, 10, eLineType.HIDDEN).ConverToEntity())

                    entities.Add(DrawPolyline(acDoc, New Point3d(ln.StartPoint.X, ln.StartPoint.Y, 0), New Point3d(ln.StartPoint.X, ln.StartPoint.Y + 600, 0),
                                256, LA_MC, 20))

                    entities.Add(DrawPolyline(acDoc, New Point3d(ln.EndPoint.X, ln.EndPoint.Y, 0), New Point3d(ln.EndPoint.X, ln.EndPoint.Y - 600, 0),
                                256, LA_MC, 20))

                    ' In the vertical layout the start label sits 300 left and 300 up, beside the
                    ' middle of the bottom stub; the end label sits 300 left and 300 down, beside
                    ' the top stub.
                    entities.Add(CreatText(acDoc, sectionName, 300, New Point3d(ln.StartPoint.X - 300, ln.StartPoint.Y + 300, 0), 0.7,
                                   256, LA_TEXT, AttachmentPoint.MiddleCenter))
                    entities.Add(CreatText(acDoc, sectionName, 300, New Point3d(ln.EndPoint.X - 300, ln.EndPoint.Y - 300, 0), 0.7,
                                   256, LA_TEXT, AttachmentPoint.MiddleCenter))

                    CreatGroup(entities.ConverToObjectIdCollection(), "MC")

                End If


                tr.Commit()
            End Using
        Catch ex As System.Exception
            ' On failure the message goes to the command line, and whatever entities were already
            ' added are still returned, possibly without the group.
            ed.WriteMessage(ex.ToString)
        End Try
        Return entities
    End Function

    ''' <summary>
    ''' Labels a top steel region at p with a tick through p, a two-leg leader, the DKT value
    ''' written along the far leg and the KHT value inside a circle of radius 62.5 at the leader's
    ''' end. Geometry is built at base size facing left (phuongX) or downward, then mirrored through
    ''' p and scaled by height/62.5.
    ''' </summary>
    Function GhiChuThepTop1(acDoc As Document,
                            p As Point3d, steelRegion As SteelRegion, height As Double, Optional phuongX As Boolean = True) As List(Of Entity)


        Dim ed = acDoc.Editor()
        Dim db = acDoc.Database()

        Dim entities As New List(Of Entity)

        Try

            Using tr = db.TransactionManager.StartTransaction()

                ' Base layout for phuongX: the leader rises 275 and then runs 425 left. The circle
                ' centre at x-488 is the leader end pushed about one radius further, so the circle
                ' sits just past the leader.
                If phuongX = True Then
                    Dim pts As New Point2dCollection
                    pts.Add(New Point2d(p.x, p.y))
                    pts.Add(New Point2d(p.x, p.y + 275))
                    pts.Add(New Point2d(p.x - 425, p.y + 275))

                    entities.Add(DrawPolyline(acDoc, pts, LA_KHAC, False))

                    ' Short 45-degree slash extending 13 each side of p, marking the anchor point.
                    entities.Add(MatCatDam.DrawLine(acDoc, New Point3d(p.X - 13, p.y - 13, 0), New Point3d(p.x + 13, p.y + 13, 0),
                                          256, LA_KHAC).ConverToEntity())

                    Dim text1 As String = steelRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing)
                    Dim text2 As String = steelRegion.SteelInfor.BlockReference.Attribute("KHT", Nothing)


                    ' x-213 is about the middle of the 425 leg, and y+295 puts the text's bottom
                    ' 20 above the leg.
                    entities.Add(CreatText(acDoc, text1, 62.5, New Point3d(p.x - 213, p.y + 295, 0), 0.7,
                               256, LA_TEXT, AttachmentPoint.BottomCenter))
                    entities.Add(DrawCirle(acDoc, New Point3d(p.x - 488, p.y + 275, 0), 62.5, LA_TEXT_MC, 256))
                    entities.Add(CreatText(acDoc, text2, 62.5, New Point3d(p.x - 488, p.y + 275, 0), 0.7,
                               256, LA_TEXT, AttachmentPoint.MiddleCenter))

                Else
                    ' Rotated form of the same layout: the leader goes 275 left and then 425 down,
                    ' and both texts are turned 90 degrees so they read along the vertical leg.
                    Dim pts As New Point2dCollection
                    pts.Add(New Point2d(p.x, p.y))
                    pts.Add(New Point2d(p.x - 275, p.y))
                    pts.Add(New Point2d(p.x - 275, p.y - 425))

                    entities.Add(DrawPolyline(acDoc, pts, LA_KHAC, False))

                    entities.Add(MatCatDam.DrawLine(acDoc, New Point3d(p.X - 13, p.y - 13, 0), New Point3d(p.x + 13, p.y + 13, 0),
                                          256, LA_KHAC).ConverToEntity())

                    Dim text1 As String = steelRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing)
                    Dim text2 As String = steelRegion.SteelInfor.BlockReference.Attribute("KHT", Nothing)

                    entities.Add(DrawCirle(acDoc, New Point3d(p.x - 275, p.y - 488, 0), 62.5, LA_TEXT_MC, 256))
                    Dim text_2 As DBText = CreatText(acDoc, text2, 62.5, New Point3d(p.x - 275, p.y - 488, 0), 0.7,
                               256, LA_TEXT, AttachmentPoint.MiddleCenter)
                    ' x-295 keeps the rotated text 20 clear of the leg at x-275, the same gap the
                    ' horizontal layout leaves above its leg.
                    Dim text_1 As DBText = CreatText(acDoc, text1, 62.5, New Point3d(p.x - 295, p.y - 213, 0), 0.7,
                               256, LA_TEXT, AttachmentPoint.BottomCenter)
                    text_2.Rotation = Math.PI / 2
                    text_1.Rotation = Math.PI / 2
                    entities.Add(text_2)
                    entities.Add(text_1)
                End If


                ' Mirrors through p. For phuongX the axis is the vertical line through p, so the
                ' leader ends up going right; otherwise it is the horizontal line through p, so
                ' the leader ends up going up. The 10000 offset only sets the axis direction.
                Dim mat As Autodesk.AutoCAD.Geometry.Matrix3d
                If phuongX Then
                    mat = Autodesk.AutoCAD.Geometry.Matrix3d.Mirroring(New Line3d(p, p.Move(0, 10000, 0)))
                Else
                    mat = Autodesk.AutoCAD.Geometry.Matrix3d.Mirroring(New Line3d(p, p.Move(10000, 0, 0)))
                End If

                For Each ent As Entity In entities
                    ' Text is not reflected as a whole; only its alignment point is moved, so it
                    ' keeps its reading direction and rotation while landing at the mirrored
                    ' position. Example: with phuongX and p at (1000,0), the circle text moves
                    ' from (512,275) to (1488,275), onto the mirrored circle centre.
                    Dim txt = TryCast(ent, DBText)
                    If txt IsNot Nothing Then
                        txt.AlignmentPoint = txt.AlignmentPoint.TransformBy(mat)
                    Else
                        ent.TransformBy(mat)
                    End If
                Next

                tr.Commit()
            End Using
        Catch ex As Exception
            ed.WriteMessage(ex.ToString)
        End Try

        ' Runs after the transaction and outside the Try, so a partial list is still scaled after
        ' an error. Example: height 250 gives a factor of 4, so the 62.5 text becomes 250 tall and
        ' the 275 leg becomes 1100.
        entities.ScaleList(p, height * 1 / 62.5)

        Return entities

    End Function

    ''' <summary>
    ''' Variant of the top label for two points a distance kc either side of p. A leader starts at
    ''' one point, a short line runs from the other point up to the leader's run, and the same DKT
    ''' text and KHT circle follow. Unlike GhiChuThepTop1 it has no tick at p and no mirroring step,
    ''' so the leader stays pointing left (phuongX) or down.
    ''' </summary>
    Function GhiChuThepTop2(acDoc As Document,
                            p As Point3d, steelRegion As SteelRegion, height As Double, kc As Double, Optional phuongX As Boolean = True) As List(Of Entity)


        Dim ed = acDoc.Editor()
        Dim db = acDoc.Database()

        Dim entities As New List(Of Entity)

        Try

            Using tr = db.TransactionManager.StartTransaction()

                ' kc arrives in final drawing units, and dividing by the later scale factor
                ' cancels that scale. For example, kc 100 with height 250 becomes 25 here and 100
                ' again after ScaleList. A height of zero makes this Double division give an
                ' infinite or NaN kc.
                kc = kc * 62.5 / height
                If phuongX = True Then
                    Dim pts As New Point2dCollection
                    ' The leader starts at p.x+kc, rises 135 and runs left past p to x-425. The
                    ' separate line from p.x-kc meets that run at y+135, joining both points to
                    ' one leader.
                    pts.Add(New Point2d(p.x + kc, p.y))
                    pts.Add(New Point2d(p.x + kc, p.y + 135))
                    pts.Add(New Point2d(p.x - 425, p.y + 135))

                    entities.Add(DrawPolyline(acDoc, pts, LA_KHAC, False))

                    entities.Add(MatCatDam.DrawLine(acDoc, New Point3d(p.x - kc, p.y, 0), New Point3d(p.x - kc, p.y + 135, 0),
                                          256, LA_KHAC).ConverToEntity())

                    Dim text1 As String = steelRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing)
                    Dim text2 As String = steelRegion.SteelInfor.BlockReference.Attribute("KHT", Nothing)


                    ' The text's bottom sits 10 above the 135 run here, half the 20 gap used by
                    ' GhiChuThepTop1.
                    entities.Add(CreatText(acDoc, text1, 62.5, New Point3d(p.x - 213, p.y + 145, 0), 0.7,
                                   256, LA_TEXT, AttachmentPoint.BottomCenter))
                    entities.Add(DrawCirle(acDoc, New Point3d(p.x - 488, p.y + 135, 0), 62.5, LA_TEXT_MC, 256))
                    entities.Add(CreatText(acDoc, text2, 62.5, New Point3d(p.x - 488, p.y + 135, 0), 0.7,
                                   256, LA_TEXT, AttachmentPoint.MiddleCenter))
                Else
                    Dim pts As New Point2dCollection
                    ' Vertical layout: the leader from p.y+kc goes 135 left and then down to
                    ' y-425, while the line from p.y-kc runs left to the same leg at x-135.
                    pts.Add(New Point2d(p.x, p.y + kc))
                    pts.Add(New Point2d(p.x - 135, p.y + kc))
                    pts.Add(New Point2d(p.x - 135, p.y - 425))

                    entities.Add(DrawPolyline(acDoc, pts, LA_KHAC, False))

                    entities.Add(MatCatDam.DrawLine(acDoc, New Point3d(p.x, p.y - kc, 0), New Point3d(p.x - 135, p.y - kc, 0),
                                          256, LA_KHAC).ConverToEntity())

                    Dim text1 As String = steelRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing)
                    Dim text2 As String = steelRegion.SteelInfor.BlockReference.Attribute("KHT", Nothing)

                    ' x-145 keeps the rotated text 10 clear of the leg at x-135.
                    Dim text_1 = CreatText(acDoc, text1, 62.5, New Point3d(p.x - 135 - 10, p.y - 213, 0), 0.7,
                                256, LA_TEXT, AttachmentPoint.BottomCenter)
                    Dim text_2 = CreatText(acDoc, text2, 62.5, New Point3d(p.x - 135, p.y - 488, 0), 0.7,
                               256, LA_TEXT, AttachmentPoint.MiddleCenter)

                    text_1.Rotation = Math.PI / 2
                    text_2.Rotation = Math.PI / 2

                    entities.Add(text_1)
                    entities.Add(text_2)

                    entities.Add(DrawCirle(acDoc, New Point3d(p.x - 135, p.y - 488, 0), 62.5, LA_TEXT_MC, 256))
                End If

                tr.Commit()
            End Using
        Catch ex As Exception
            ed.WriteMessage(ex.ToString)
        End Try
        ' Scales about p like the other label functions; because kc was pre-divided above, the two
        ' points end up exactly kc from p.
        entities.ScaleList(p, height * 1 / 62.5)
        Return entities

    End Function

    ''' <summary>
    ''' Bottom steel counterpart of GhiChuThepTop1 with the same tick, text and circle. Here the
    ''' leader drops 315 below p before its 425 run, and the vertical layout turns right instead of
    ''' left. It is mirrored through p and scaled by height/62.5 in the same way.
    ''' </summary>
    Function GhiChuThepBot1(acDoc As Document,
                            p As Point3d, steelRegion As SteelRegion, height As Double, Optional phuongX As Boolean = True) As List(Of Entity)


        Dim ed = acDoc.Editor()
        Dim db = acDoc.Database()

        Dim entities As New List(Of Entity)

        Try

            Using tr = db.TransactionManager.StartTransaction()

                If phuongX = True Then
                    Dim pts As New Point2dCollection
                    pts.Add(New Point2d(p.x, p.y))
                    pts.Add(New Point2d(p.x, p.y - 315))
                    pts.Add(New Point2d(p.x - 425, p.y - 315))

                    entities.Add(DrawPolyline(acDoc, pts, LA_KHAC, False))

                    entities.Add(MatCatDam.DrawLine(acDoc, New Point3d(p.X - 13, p.y - 13, 0), New Point3d(p.x + 13, p.y + 13, 0),
                                          256, LA_KHAC).ConverToEntity())

                    Dim text1 As String = steelRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing)
                    Dim text2 As String = steelRegion.SteelInfor.BlockReference.Attribute("KHT", Nothing)


                    ' Unlike the top labels, the DKT text's bottom sits directly on the leg at
                    ' y-315, with no gap.
                    entities.Add(CreatText(acDoc, text1, 62.5, New Point3d(p.x - 213, p.y - 315, 0), 0.7,
                               256, LA_TEXT, AttachmentPoint.BottomCenter))

                    entities.Add(DrawCirle(acDoc, New Point3d(p.x - 488, p.y - 315, 0), 62.5, LA_TEXT_MC, 256))

                    entities.Add(CreatText(acDoc, text2, 62.5, New Point3d(p.x - 488, p.y - 315, 0), 0.7,
                                           256, LA_TEXT, AttachmentPoint.MiddleCenter))

                Else
                    ' Vertical base layout: 315 right and then 425 down. After the mirror about
                    ' the horizontal line through p, it becomes 315 right and then 425 up.
                    Dim pts As New Point2dCollection
                    pts.Add(New Point2d(p.x, p.y))
                    pts.Add(New Point2d(p.x + 315, p.y))
                    pts.Add(New Point2d(p.x + 315, p.y - 425))

                    entities.Add(DrawPolyline(acDoc, pts, LA_KHAC, False))

                    entities.Add(MatCatDam.DrawLine(acDoc, New Point3d(p.X - 13, p.y - 13, 0), New Point3d(p.x + 13, p.y + 13, 0),
                                          256, LA_KHAC).ConverToEntity())

                    Dim text1 As String = steelRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing)
                    Dim text2 As String = steelRegion.SteelInfor.BlockReference.Attribute("KHT", Nothing)

                    ' The alignment point lies on the leg at x+315, so the rotated text touches
                    ' the leg, and its body extends toward smaller x, between the leg and p.
                    Dim text_1 = CreatText(acDoc, text1, 62.5, New Point3d(p.x + 315, p.y - 213, 0), 0.7, 256, LA_TEXT, AttachmentPoint.BottomCenter)
                    Dim text_2 = CreatText(acDoc, text2, 62.5, New Point3d(p.x + 315, p.y - 488, 0), 0.7, 256, LA_TEXT, AttachmentPoint.MiddleCenter)
                    text_1.Rotation = Math.PI / 2
                    text_2.Rotation = Math.PI / 2

                    entities.Add(text_1)
                    entities.Add(text_2)

                    entities.Add(DrawCirle(acDoc, New Point3d(p.x + 315, p.y - 488, 0), 62.5, LA_TEXT_MC, 256))
                End If

                ' Same mirror as GhiChuThepTop1: phuongX flips about the vertical line through p
                ' so the run goes right; otherwise it flips about the horizontal line through p.
                Dim mat As Autodesk.AutoCAD.Geometry.Matrix3d
                If phuongX Then
                    mat = Autodesk.AutoCAD.Geometry.Matrix3d.Mirroring(New Line3d(p, p.Move(0, 10000, 0)))
                Else
                    mat = Autodesk.AutoCAD.Geometry.Matrix3d.Mirroring(New Line3d(p, p.Move(10000, 0, 0)))
                End If

                For Each ent As Entity In entities
                    Dim txt = TryCast(ent, DBText)
                    If txt IsNot Nothing Then
                        txt.AlignmentPoint = txt.AlignmentPoint.TransformBy(mat)
                    Else
                        ent.TransformBy(mat)
                    End If
                Next

                tr.Commit()
            End Using
        Catch ex As Exception
            ed.WriteMessage(ex.ToString)
        End Try
        ' Scaling comes after the mirror, and both are centred on p, so p itself stays fixed while
        ' everything else moves.
        entities.ScaleList(p, height * 1 / 62.5)
        Return entities

    End Function

End Module
End Namespace

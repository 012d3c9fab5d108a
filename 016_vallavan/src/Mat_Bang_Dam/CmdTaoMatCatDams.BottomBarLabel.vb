' Builds a steel annotation at point p: a two-segment leader, a separate tick line, the block's
' DKT text along the leader, and the KHT text inside a circle. Every entity is laid out at a base
' text height of 62.5 and the whole list is then scaled about p, so all fixed offsets grow with
' the requested height.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
Partial Public Module CmdTaoMatCatDams

    Public Function GhiChuThepBot2(ByVal acDoc As Document, ByVal p As Point3d, ByVal steelRegion As SteelRegion,
                                   ByVal height As Double, ByVal kcGhichu As Double, Optional phuongX As Boolean = True) As List(Of Entity)
        Dim acCurEd As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database
        Dim liEn As New List(Of Entity)
        Try
            Using tran As Transaction = db.TransactionManager.StartTransaction
                ' Pre-divides the offset so that the final scale restores it; for example, with
                ' height 125 and kcGhichu 100 this gives 50, which becomes 100 again after scaling
                ' by 2.
                kcGhichu = kcGhichu * 62.5 / height
                ' Horizontal layout: the leader drops 185 from p.X+kcGhichu, then runs left to
                ' p.X-425, and a tick line mirrors it at p.X-kcGhichu.
                If phuongX Then
                    Dim pts As New Point2dCollection
                    pts.Add(New Point2d(p.X + kcGhichu, p.Y))
                    pts.Add(New Point2d(p.X + kcGhichu, p.Y - 185))
                    pts.Add(New Point2d(p.X - 425, p.Y - 185))
                    liEn.Add(MatCatDam.DrawPolyline(acDoc, pts, LA_KHAC, False))
                    liEn.Add(MatCatDam.DrawLine(acDoc, New Point3d(p.X - kcGhichu, p.Y, 0), New Point3d(p.X - kcGhichu, p.Y - 185, 0), 256, LA_KHAC).ConverToEntity)

                    ' Both labels come from attributes of the region's block reference, read
                    ' identically in each branch.
                    Dim a1 As String = steelRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing)
                    Dim a2 As String = steelRegion.SteelInfor.BlockReference.Attribute("KHT", Nothing)
                    liEn.Add(MatCatDam.CreatText(acDoc, a1, 62.5, New Point3d(p.X - 213, p.Y - 185, 0), 0.7, 256, LA_TEXT, AttachmentPoint.BottomCenter))
                    ' The circle centre at 488 is 425 plus about the 62.5 radius, so the circle
                    ' sits just beyond the leader's end.
                    liEn.Add(MatCatDam.DrawCirle(acDoc, New Point3d(p.X - 488, p.Y - 185, 0), 62.5, LA_TEXT_MC, 256))
                    liEn.Add(MatCatDam.CreatText(acDoc, a2, 62.5, New Point3d(p.X - 488, p.Y - 185, 0), 0.7, 256, LA_TEXT, AttachmentPoint.MiddleCenter))
                Else
                    Dim pts As New Point2dCollection
                    pts.Add(New Point2d(p.X, p.Y + kcGhichu))
                    pts.Add(New Point2d(p.X + 185, p.Y + kcGhichu))
                    pts.Add(New Point2d(p.X + 185, p.Y - 425))
                    liEn.Add(MatCatDam.DrawPolyline(acDoc, pts, LA_KHAC, False))
                    liEn.Add(MatCatDam.DrawLine(acDoc, New Point3d(p.X, p.Y - kcGhichu, 0), New Point3d(p.X + 185, p.Y - kcGhichu, 0), 256, LA_KHAC).ConverToEntity)
                    Dim a1 As String = steelRegion.SteelInfor.BlockReference.Attribute("DKT", Nothing)
                    Dim a2 As String = steelRegion.SteelInfor.BlockReference.Attribute("KHT", Nothing)
                    Dim dbt1 As DBText = MatCatDam.CreatText(acDoc, a1, 62.5, New Point3d(p.X + 185, p.Y - 213, 0), 0.7, 256, LA_TEXT, AttachmentPoint.BottomCenter)
                    Dim dbt2 As DBText = MatCatDam.CreatText(acDoc, a2, 62.5, New Point3d(p.X + 185, p.Y - 488, 0), 0.7, 256, LA_TEXT, AttachmentPoint.MiddleCenter)
                    ' The texts are turned a quarter turn so they read along the vertical leader.
                    dbt1.Rotation = Math.PI / 2
                    dbt2.Rotation = Math.PI / 2
                    liEn.Add(dbt1)
                    liEn.Add(dbt2)
                    liEn.Add(MatCatDam.DrawCirle(acDoc, New Point3d(p.X + 185, p.Y - 488, 0), 62.5, LA_TEXT_MC, 256))
                End If
                tran.Commit()
            End Using
        Catch ex As Exception
            ' On failure only a message is written, and whatever entities were already collected
            ' are still scaled and returned.
            acCurEd.WriteMessage(ex.ToString)
        End Try
        ' The factor height/62.5 maps base units to the drawing; at height 125 the 185 drop
        ' becomes 370.
        liEn.ScaleList(p, height * 1 / 62.5)
        Return liEn
    End Function


End Module
End Namespace

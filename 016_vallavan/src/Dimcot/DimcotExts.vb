' Prompts the user to select lines and block references. It keeps the lines on the layer named by
' LA_TRUC as axes, and takes the insertion point of each selected block reference as a 2D point.
' It then builds one Tuyen per axis from all those points and draws its dimensions through VeDim.
' The whole run sits inside one document lock and one read transaction. Each VeDim call opens
' further transactions of its own while this one is still open, and the outer transaction is
' committed only after every axis has been processed.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Namespace Dimcot
    Public Class DimcotExts
        Public Shared Sub GiongblockCMD()
            Dim doc As Document = Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed As Editor = doc.Editor
            Dim line As Line = Nothing
            Dim bref As BlockReference = Nothing
            ' The lock spans both the selection and the drawing, so dimensions appended by
            ' Tuyen.VeDim are written while the document is locked.
            Using doc.LockDocument()
                Dim ent As PromptEntityOptions =
                    New PromptEntityOptions(vbLf & "Pick trục để lấy lọc layer")
                ent.SetRejectMessage("Please pick polyline")
                ent.AddAllowedClass(GetType(Curve), False)

                Dim typedvals As TypedValue() =
                    {New TypedValue(CInt(DxfCode.Start), "LINE,INSERT")}
                Dim filterList As SelectionFilter = New SelectionFilter(typedvals)
                Dim selectOpts As PromptSelectionOptions = New PromptSelectionOptions()
                Dim ss As PromptSelectionResult = ed.GetSelection(selectOpts, filterList)
                If ss.Status <> PromptStatus.OK Then Exit Sub
                Dim ObjectIds As ObjectId() = ss.Value.GetObjectIds()
                Dim kc As Double = 1800
                Dim cacLines As New List(Of Line)
                Dim tuyens As New List(Of Tuyen)
                Dim pts As New List(Of Point2d)
                Using tr = db.TransactionManager.StartTransaction
                    Dim laTruc As String = LA_TRUC()
                    For Each id As ObjectId In ObjectIds
                        Dim obj = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                        line = TryCast(obj, Line)
                        ' Lines on any other layer drop into the Else branch, where the cast to
                        ' BlockReference fails, so they are ignored.
                        If line IsNot Nothing AndAlso Equals(line.Layer, laTruc) Then
                            cacLines.Add(line)
                        Else
                            bref = TryCast(obj, BlockReference)
                            If bref IsNot Nothing Then
                                pts.Add(Point3dExt.ToPoint2d(bref.Position))
                            End If
                        End If
                    Next
                    ' At least one block point and two axis lines are needed; otherwise the
                    ' command returns and nothing is drawn.
                    If pts.Count = 0 OrElse cacLines.Count < 2 Then Exit Sub

                    ' Every axis receives the full point list; Tuyen itself keeps only the points
                    ' that LocKhoangCach returns for distance kc.
                    For Each line1 In cacLines
                        Dim tuyen1 As New Tuyen(line1, pts, kc)
                        tuyen1.VeDim()
                    Next

                    tr.Commit()
                End Using
            End Using
        End Sub
    End Class
End Namespace

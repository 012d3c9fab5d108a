' Collects selected block references and a picked point, then, inside one document lock and one
' transaction, opens each block whose real name passes the "THEP-LOAI" check for write. The picked
' point is projected onto the block's rotated X axis and clamped by its L1 and L3 values. The
' result is written to the "Position1 X" dynamic property, and the number of blocks handled is
' reported at the end.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices.Core


Namespace Mat_Bang_Dam
''' <summary>
''' Command DOT_VALLAVAN moves each selected reinforcement block's text along its bar to the picked
''' point, kept short of both bar ends.
''' </summary>
Public Class cmdDongTextThepSan
    <CommandMethod("DOT_VALLAVAN")>
    Public Sub DongTextThepSan()
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim db As Database = doc.Database

        ed.WriteMessage(vbLf & "Chọn các block thép sàn cần dóng text:")

        ' The filter keeps only INSERT entities, but the TryCast below still skips anything that
        ' is not a BlockReference.
        Dim selFilter As New SelectionFilter({New TypedValue(DxfCode.Start, "INSERT")})
        Dim selRes As PromptSelectionResult = ed.GetSelection(selFilter)
        If selRes.Status <> PromptStatus.OK Then Exit Sub

        Dim ptOpts As New PromptPointOptions(vbLf & "Chọn vị trí dóng text:")
        Dim ptRes As PromptPointResult = ed.GetPoint(ptOpts)
        If ptRes.Status <> PromptStatus.OK Then Exit Sub
        Dim clickPt As Point3d = ptRes.Value

        Dim soBlockXuLy As Integer = 0

        Using docLock As DocumentLock = doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                For Each selObj In selRes.Value
                    Dim br = TryCast(tr.GetObject(selObj.ObjectId, OpenMode.ForWrite), BlockReference)
                    If br Is Nothing Then
                        Continue For
                    End If

                    Dim sBlockName = br.RealName()

                    If Not sBlockName.Any("THEP-LOAI") Then
                        Continue For
                    End If

                    ' Tính trục block (pha theo rotation)
                    Dim axisDir As New Vector3d(Math.Cos(br.Rotation), Math.Sin(br.Rotation), 0)
                    ' The Z difference drops out of the dot product because axisDir has zero Z.
                    Dim vClick As Vector3d = clickPt - br.Position

                    ' Hoành độ dọc theo trục block
                    Dim proj As Double = vClick.DotProduct(axisDir)

                    ' Giới hạn hoành độ trong phạm vi block
                    Dim oneSide As Double = br.DoubleProperty("L1")
                    Dim twoSide As Double = br.DoubleProperty("L3")
                    Dim offset As Double = 100  ' số "đẩy vào"

                    ' Example: with L1=1000 and L3=800, the range is -700..900, so proj 1200
                    ' becomes 900 and -750 becomes -700. If L1+L3 is below 200, the bounds cross
                    ' and the lower bound wins.
                    proj = Math.Max(-twoSide + offset, Math.Min(oneSide - offset, proj))

                    For Each prop As DynamicBlockReferenceProperty In br.DynamicBlockReferencePropertyCollection
                        If prop.PropertyName = "Position1 X" AndAlso Not prop.ReadOnly Then
                            ' A failed assignment is ignored, so the block keeps its old text
                            ' position.
                            Try
                                prop.Value = proj
                            Catch
                                ' bỏ qua nếu không gán được
                            End Try
                        End If
                    Next

                    ' Counted even when no writable "Position1 X" exists or the assignment failed.
                    soBlockXuLy += 1
                Next

                ' Commits all edits at once, and an exception before this point discards them all.
                tr.Commit()
            End Using
        End Using

        ed.WriteMessage(vbLf & $"Đã dóng text cho {soBlockXuLy} block thép sàn.")
    End Sub
End Class
End Namespace

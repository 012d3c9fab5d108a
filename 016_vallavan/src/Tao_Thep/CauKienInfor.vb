' Builds a steel schedule in the current drawing from a list of members, each with its own steel
' items. The jig overload shows a header preview for the user to drag. The preview is block
' B.BangDau, or a shape built from the extents (0,0) to (1890,-230) when that block is missing. It
' then hands the picked point to the second overload. That overload inserts the header there and
' stacks one row block per steel item below it. Each member's rows are grouped under a member
' block whose Height is the sum of those rows. All drawing happens in one transaction under a
' document lock.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports System.Collections.Generic
Namespace Tao_Thep
Public Class CauKienInfor
    Public BlockReference As BlockReference
    Public Property TenCK As String
    Public Property SoluongCK As String
    Public Property Steels As List(Of SteelInfor)
End Class
Public Module CauKienInforExts
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
   <System.Runtime.CompilerServices.Extension>
   Public Sub DrawTable(ByVal CauKiens As List(Of CauKienInfor))
        Dim db = HostApplicationServices.WorkingDatabase
        Dim os As New DBObjectCollection
        Dim tblid = vallavan.Tbls.Search(db, "B.BangDau", vallavan.Tbls.TBType.Block)
        If tblid <> ObjectId.Null Then
            Dim blockr As New BlockReference(Point3d.Origin, tblid)
            os.Add(blockr)
        Else
            os.Add(Curves.FromExtents(Point3d.Origin, New Point3d(1890, -230, 0)))
        End If
        Dim pt0 = Point3d.Origin
        ' Any status other than OK ends the command without drawing anything.
        Dim kq = Jigs.JigTranslationWithoutBasePoint(os, pt0, "", "", vbLf & "Xác định điểm: ")
        If kq <> PromptStatus.OK Then
            Exit Sub
        End If
        Call DrawTable(CauKiens, pt0)
    End Sub
    <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Public Sub DrawTable(ByVal CauKiens As List(Of CauKienInfor), ByVal pt0 As Point3d)
        Dim db = HostApplicationServices.WorkingDatabase
        Dim os As New DBObjectCollection
        Dim tblid = vallavan.Tbls.Search(db, "B.BangDau", vallavan.Tbls.TBType.Block)
        Dim blockr As BlockReference
        If tblid <> ObjectId.Null Then
            blockr = New BlockReference(Point3d.Origin, tblid)
            os.Add(blockr)
        Else
            os.Add(Curves.FromExtents(Point3d.Origin, New Point3d(1890, -230, 0)))
        End If
        Using lk = Curs.Document.LockDocument
            Try
                vallavan.mdl_setup_sxcad.Khoi_Tao_sxcad()
                Using tr = Curs.Start(Nothing)
                    Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ' The header entities are made at the origin and then shifted by the vector
                    ' from the origin to pt0.
                    Dim mtr = Matrix3d.Displacement(pt0.GetAsVector)
                    For Each ent As Entity In os
                        ent.TransformBy(mtr)
                        ent.ToDatabase(tr, btr)
                        Call ent.SetLayer(mdl_setup_sxcad.LA_DUT)
                    Next
                    ' Member rows start 230 below the picked point, the header's height; for
                    ' example, pt0.Y = 1000 gives 770.
                    pt0 = New Point3d(pt0.X, pt0.Y - 230, 0)
                    ' ht is the total height of the members drawn so far, so each member starts
                    ' directly below the previous one.
                    Dim ht = 0.0

                    For Each cauKien In CauKiens
                        ' A member with no steel is skipped and adds no height; a Nothing Steels
                        ' list throws and is reported by the Catch below.
                        If cauKien.Steels.Count = 0 Then
                            Continue For
                        End If

                        Dim pt = New Point3d(pt0.X, pt0.Y - ht, 0)

                        Dim tblidCK = vallavan.Tbls.Search(db, "B.BangDauCK", vallavan.Tbls.TBType.Block)
                        ' The member block is placed at the member's top but added to the drawing
                        ' only after its rows, once its Height is known; without B.BangDauCK the
                        ' rows are still drawn.
                        Dim blockrCK As BlockReference = If(tblidCK <> ObjectId.Null, New BlockReference(pt, tblidCK), Nothing)
                        Dim cao = 0.0

                        For Each item In cauKien.Steels
                            ' Rows sit 150 to the right of the member's point, and cao is the
                            ' height taken by this member's earlier rows.
                            Dim pt1 = New Point3d(pt.X + 150, pt.Y - cao, 0)
                            item.Convert()
                            Dim tblid1 = vallavan.Tbls.Search(db, item.Block, vallavan.Tbls.TBType.Block)

                            If tblid1 <> ObjectId.Null Then
                                Dim block1 As New BlockReference(pt1, tblid1)
                                block1.ToDatabase(tr, btr)
                                Call block1.SetLayer(mdl_setup_sxcad.LA_DUT)

                                item.SaveTo(block1)
                                Dim al1 = block1.Initial(tr, Nothing)
                                Dim cao2 = Defs.GetHeight(block1, item.Block)
                                ' Moving the row down by its own height makes it fill the band
                                ' below pt1; for example, cao2 = 40 inserted at Y = -230 ends at Y
                                ' = -270, and the next row starts 40 lower.
                                block1.TransformBy(Matrix3d.Displacement(New Vector3d(0, -cao2, 0)))
                                ' Each attribute gets the item value named by its tag, and a
                                ' Nothing value becomes an empty string.
                                For Each ai In al1
                                    Dim value = item.GetProperty(ai.Tag)
                                    ai.TextString = If(value Is Nothing, "", value.ToString)
                                Next
                                vallavan.EDs.WriteLine($"Preparing set Leg1/Leg2={item.LEG1?.ToString}/{item.LEG2?.ToString}", "")
                                ' The leg properties are set only when the item has a value, and
                                ' each value and its type are echoed to the command line.
                                If item.LEG1 IsNot Nothing Then
                                    block1.Property("leg1", item.LEG1)
                                    vallavan.EDs.Princ("leg1=" & item.LEG1 & item.LEG1.GetType.Name, "")
                                End If
                                If item.LEG2 IsNot Nothing Then
                                    block1.Property("leg2", item.LEG2)
                                    vallavan.EDs.Princ("leg2=" & item.LEG2 & item.LEG2.GetType.Name, "")
                                End If
                                ' A 1740-long horizontal line starts at the row's final position
                                ' and carries the same xdata as the member block.
                                Dim ln = New Line(block1.Position, New Point3d(block1.Position.X + 1740, block1.Position.Y, 0))
                                ln.SetLayer(mdl_setup_sxcad.LA_BT)
                                ln.ToDatabase(tr, btr)
                                vallavan.Xdatas.AddXdata(ln, "MIVELIA.VHH.TTH.BDCK", "B.BangDauCK")
                                ' Only rows whose block was found add height, so a missing block
                                ' prints a message and leaves no gap.
                                cao += cao2
                            Else
                                vallavan.EDs.WriteLine($"{vbLf}Không tìm thấy block: {item.Block}", "")
                            End If
                        Next
                        If blockrCK IsNot Nothing Then
                            blockrCK.ToDatabase(tr, btr)
                            blockrCK.SetLayer(mdl_setup_sxcad.LA_DUT)
                            Dim al1 = blockrCK.Initial(tr, Nothing)
                            For Each ai In al1
                                If ai.Tag.Any({"TenCK"}) Then ai.TextString = cauKien.TenCK
                                If ai.Tag.Any({"SoluongCK"}) Then ai.TextString = $"SL: {cauKien.SoluongCK}"
                            Next
                            ' The member block's Height is the sum of its row heights; for
                            ' example, rows of 40 and 60 give 100.
                            blockrCK.SetPros("Height", cao)

                            vallavan.Xdatas.AddXdata(blockrCK, "MIVELIA.VHH.TTH.BDCK", "B.BangDauCK")
                        End If
                        ' ht grows by the same sum, so the next member starts that much lower.
                        ht += cao
                    Next
                    ' This is the only commit. An exception before it is reported, and the
                    ' transaction is disposed uncommitted, so nothing from this call stays in the
                    ' drawing.
                    tr.Commit()
                End Using
            Catch ex As Exception
                vallavan.EDs.WriteLine($"{vbLf}Lỗi: {ex.Message}", "")
            End Try
        End Using
    End Sub
End Module
End Namespace

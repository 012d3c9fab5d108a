' Builds the pieces of a beam section drawing: a merged outline of floor and beam regions, a
' rectangle for each beam the cut line crosses, and a row of grid axes with bubbles, spacing
' dimensions and an underlined section title. CreateSectionBeam and CreateGird take the same cut
' line and insertion point. Their phuongX flag chooses a cut along X, with everything laid out
' below pInsert.Y, or a cut along Y, with everything laid out to the right of pInsert.X.
' CreateGird calls CreateHeaderGird once for each grid crossing. CreateBoundary relies on Explode
' to break region pieces down into curves before they are joined. Each method catches its own
' exception, writes it to the editor and returns whatever it had collected up to that point.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports CadquameLin.Services
Imports vallavan.BeamAndSectionNameList
Imports vallavan.GiaoCatDamVaCotBaDoan
Imports vallavan.mdl_create_Entities
Imports vallavan.mdl_main_vallavan
Imports vallavan.mdl_setup_vallavan

Namespace Mat_Bang_Dam
Partial Public Module CmdTaoMatCatDams
    ''' <summary>
    ''' Turns every floor and beam into a region and unites them all into the first region. The
    ''' united outline is exploded twice and the resulting curves are joined within a 0.01
    ''' tolerance. Those joined curves are added to the database and returned. The source floors and
    ''' beams are erased afterwards, so callers must not use those entities again.
    ''' </summary>
    Public Function CreateBoundary(acDoc As Document, floors As List(Of Entity), beams As List(Of Entity), layer As String, Optional phuongX As Boolean = True) As DBObjectCollection
        Dim ed As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database
        Dim dbs As New DBObjectCollection
        Try
            Using ts As Transaction = db.TransactionManager.StartTransaction
                Dim lst As New List(Of Region)
                ' Floors are added before beams, so the first floor region (or the first beam, if
                ' there are no floors) becomes the target that every other region is united into.
                floors.ForEach(Sub(x) lst.Add(Make3dMongThang.ToRegion(x)))
                beams.ForEach(Sub(x) lst.Add(Make3dMongThang.ToRegion(x)))
                If lst.Count > 0 Then
                    Dim reResult As Region = lst.FirstOrDefault
                    ' BooleanOperation modifies reResult in place. After this loop only reResult
                    ' holds the union, and the other regions in lst are consumed by the operation.
                    For Each regin As Region In lst.Skip(1)
                        reResult.BooleanOperation(BooleanOperationType.BoolUnite, regin)
                    Next

                    ' Color index 256 is ByLayer, so the outline takes its color from LA_BT.
                    SetLayer(reResult, LA_BT)
                    reResult.ColorIndex = 256
                    ' Exploding a region can yield nested pieces, so the result is exploded again
                    ' through Explode. This leaves simple curves that TryCombine can join end to
                    ' end.
                    dbs = Curves.TryCombine(Explode(Curves.Explode(reResult)), False, 0.01)
                    dbs.ToDatabase(-1)
                End If
                ' This runs even when lst is empty. It gives the intermediate regions the caller's
                ' layer, while the combined outline stays on LA_BT.
                For Each re As Region In lst
                    re.Layer = layer
                Next
                ' Erasing happens inside the same transaction as the outline creation. If anything
                ' above throws, the commit is skipped and the source entities are not erased.
                floors.ForEach(Sub(x) x.Erase())
                beams.ForEach(Sub(x) x.Erase())
                ts.Commit()
            End Using
        Catch ex As Exception
            ed.WriteMessage(ex.ToString)
        End Try
        Return dbs
    End Function
    ''' <summary>
    ''' Explodes every non-null entity of the collection and gathers all the pieces into one new
    ''' collection. Nothing entries are skipped, and the input collection itself is left unchanged.
    ''' </summary>
    Public Function Explode(dbs As DBObjectCollection) As DBObjectCollection
        Dim db1 As New DBObjectCollection
        For Each ie As Entity In dbs
            If ie IsNot Nothing Then
                DBObjectCollections.Add(db1, Curves.Explode(ie))
            End If
        Next
        Return db1
    End Function

    ''' <summary>
    ''' Draws one rectangle per beam whose axis line is crossed by the cut line ln. Its width runs
    ''' between the points where ln meets the beam's two side curves, and its depth is beam.H.
    ''' </summary>
    Public Function CreateSectionBeam(acDoc As Document, plan As Plan,
                                      Pbase As Point3d, allbeams As List(Of BeamInfor), ln As Line,
                                      pInsert As Point3d, Optional phuongX As Boolean = True) As List(Of Entity)
        Dim ed As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database
        Dim lst As New List(Of Entity)
        Try
            Using ts As Transaction = db.TransactionManager.StartTransaction
                If phuongX Then
                    Dim ln0 As Line = TryCast(ln.Clone, Line)
                    ' Vt0 maps the cut line into the frame where the beam curves sit: the plan
                    ' boundary's lower-left corner is moved onto Pbase. Example: with the boundary
                    ' minimum at (0,0) and Pbase at (10000,0), Vt0 = (10000,0).
                    Dim Vt0 As Vector3d = plan.Boundary.Bounds.Value.MinPoint.GetVectorTo(Pbase)
                    Dim Vt0r As Vector3d = Vt0 * -1
                    ' Only the clone is moved, so the caller's line ln stays where it was.
                    ln0.TransformBy(Matrix3d.Displacement(Vt0))
                    pInsert = pInsert.TransformBy(Matrix3d.Displacement(Vt0))
                    For Each beam As BeamInfor In allbeams
                        Dim Pintersect As Point3dCollection = Curves.Intersects(ln0, beam.Line, Intersect.OnBothOperands)
                        If Pintersect.Count > 0 Then
                            ' If ln0 crosses the axis but not a side curve, FirstOrDefault on
                            ' Point3d yields the origin, and that point becomes the rectangle's
                            ' edge.
                            Dim Pcleft As Point3d = TimGiaoCat.ToList(Curves.Intersects(ln0, beam.CLeft, Intersect.OnBothOperands)).FirstOrDefault
                            Dim Pcright As Point3d = TimGiaoCat.ToList(Curves.Intersects(ln0, beam.CRight, Intersect.OnBothOperands)).FirstOrDefault
                            ' Along X, the rectangle spans from the left-side X to the right-side
                            ' X and hangs beam.H below the shifted insertion Y.
                            Dim bL As Entity = MatCatDam.DrawRectang(acDoc, New Point3d(Pcleft.X, pInsert.Y, 0), New Point3d(Pcright.X, pInsert.Y - beam.H, 0), 256, "Beam").ConverToEntity
                            lst.Add(bL)
                            ' Shifting back by -Vt0 returns the rectangle to the cut line's frame.
                            ' In the example above, a side at X = 12000 ends up at X = 2000, and
                            ' the top edge lands on the caller's pInsert.Y.
                            bL.TransformBy(Matrix3d.Displacement(Vt0r))
                        End If
                    Next
                Else
                    Dim ln0 As Line = TryCast(ln.Clone, Line)
                    Dim Vt0 As Vector3d = plan.Boundary.Bounds.Value.MinPoint.GetVectorTo(Pbase)
                    Dim Vt0r As Vector3d = Vt0 * -1
                    ln0.TransformBy(Matrix3d.Displacement(Vt0))
                    pInsert = pInsert.TransformBy(Matrix3d.Displacement(Vt0))
                    For Each beam As BeamInfor In allbeams
                        Dim Pintersect As Point3dCollection = Curves.Intersects(ln0, beam.Line, Intersect.OnBothOperands)
                        If Pintersect.Count > 0 Then
                            Dim Pcleft As Point3d = TimGiaoCat.ToList(Curves.Intersects(ln0, beam.CLeft, Intersect.OnBothOperands)).FirstOrDefault
                            Dim Pcright As Point3d = TimGiaoCat.ToList(Curves.Intersects(ln0, beam.CRight, Intersect.OnBothOperands)).FirstOrDefault
                            ' Along Y, the rectangle spans from the left-side Y to the right-side
                            ' Y, and its depth beam.H extends toward +X from the shifted insertion
                            ' X.
                            Dim bL As Entity = MatCatDam.DrawRectang(acDoc, New Point3d(pInsert.X, Pcleft.Y, 0), New Point3d(pInsert.X + beam.H, Pcright.Y, 0), 256, "Beam").ConverToEntity
                            lst.Add(bL)
                            bL.TransformBy(Matrix3d.Displacement(Vt0r))
                        End If
                    Next
                End If
                ts.Commit()
            End Using
        Catch ex As Exception
            ed.WriteMessage(ex.ToString)
        End Try
        Return lst
    End Function
    ''' <summary>
    ''' Finds where each grid center line crosses ln and sorts those crossings along the cut. It
    ''' then draws the axes, bubbles, chain dimensions, an overall dimension and the section title.
    ''' Unlike CreateSectionBeam, ln is used unshifted.
    ''' </summary>
    Public Function CreateGird(acDoc As Document, plan As Plan, ln As Line, pInsert As Point3d, layer As String, SectionName As String, height As Double, Optional phuongX As Boolean = True) As List(Of Entity)
        Dim ed As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database
        Dim lst As New List(Of Entity)
        Try
            Using ts As Transaction = db.TransactionManager.StartTransaction
                If phuongX Then
                    'Vẽ trục 
                    Dim lstGrid As New List(Of GridInfor)
                    For Each itr As GridInfor In plan.GridsAndName
                        Dim curve As Curve = itr.CenterLine
                        Dim name As String = itr.Name
                        ' A grid line that crosses ln more than once adds several entries with the
                        ' same name. A grid that misses ln adds none.
                        Dim pts As Point3dCollection = MatCatDam.GetIntersectionTwoEntity(curve, ln, Intersect.OnBothOperands)
                        For Each point As Point3d In pts
                            lstGrid.Add(New GridInfor(point, name))
                        Next
                    Next
                    ' Sorting by X puts the axes in left-to-right order. The chain dimensions
                    ' below depend on this to pair each axis with its neighbour.
                    lstGrid = lstGrid.OrderBy(Function(x) x.Position.X).ToList
                    For i As Integer = 0 To lstGrid.Count - 1
                        ' Each axis runs from 300 above to 700 below pInsert.Y. The dimensions
                        ' attach at its lower end.
                        lst.Add(MatCatDam.DrawLine(acDoc, New Point3d(lstGrid(i).Position.X, pInsert.Y + 300, 0), New Point3d(lstGrid(i).Position.X, pInsert.Y - 700, 0), 256, LA_TRUC).ConverToEntity)
                        ' The bubble center sits 1200 below pInsert.Y, which leaves room under the
                        ' dimension lines.
                        lst.Add(CreateHeaderGird(acDoc, New Point3d(lstGrid(i).Position.X, pInsert.Y - 1200, 0), lstGrid(i).Name, height))
                        If i < lstGrid.Count - 1 Then
                            lst.Add(MatCatDam.CreateDimension(acDoc, New Point3d(lstGrid(i).Position.X, pInsert.Y - 700, 0), New Point3d(lstGrid(i + 1).Position.X, pInsert.Y - 700, 0), New Point3d(lstGrid(i + 1).Position.X, pInsert.Y - 800, 0), layer, height, 0))
                        End If
                    Next
                    If lstGrid.Count > 0 Then
                        ' The overall dimension, from the first to the last axis, sits 250 below
                        ' the axis ends, below the chain dimensions. It is skipped when no grid
                        ' crosses ln.
                        lst.Add(MatCatDam.CreateDimension(acDoc, New Point3d(lstGrid(0).Position.X, pInsert.Y - 700, 0), New Point3d(lstGrid(lstGrid.Count - 1).Position.X, pInsert.Y - 700, 0), New Point3d(lstGrid(0).Position.X, pInsert.Y - 950, 0), layer, height, 0))
                        ' %%U is the AutoCAD underline code. The title is centered between the
                        ' outer axes at pInsert.Y - 1520, with a text height of 1.5 times height.
                        lst.Add(MatCatDam.CreatText(acDoc, "%%UMẶT CẮT " & SectionName & "-" & SectionName, 1.5 * height, New Point3d((lstGrid(0).Position.X + lstGrid(lstGrid.Count - 1).Position.X) / 2, pInsert.Y - 700 - 700 - 120, 0), 0.7, 256, LA_TEXT, AttachmentPoint.BottomCenter))
                    End If
                Else
                    'Vẽ trục 
                    Dim lstGrid As New List(Of GridInfor)
                    For Each itr As GridInfor In plan.GridsAndName
                        Dim curve As Curve = itr.CenterLine
                        Dim name As String = itr.Name
                        Dim pts As Point3dCollection = MatCatDam.GetIntersectionTwoEntity(curve, ln, Intersect.OnBothOperands)
                        For Each point As Point3d In pts
                            lstGrid.Add(New GridInfor(point, name))
                        Next
                    Next
                    ' For a Y-direction cut, the axes are ordered bottom to top. Every offset
                    ' below mirrors the X case, with +X taking the place of -Y.
                    lstGrid = lstGrid.OrderBy(Function(x) x.Position.Y).ToList
                    For i As Integer = 0 To lstGrid.Count - 1
                        lst.Add(MatCatDam.DrawLine(acDoc, New Point3d(pInsert.X - 300, lstGrid(i).Position.Y, 0), New Point3d(pInsert.X + 700, lstGrid(i).Position.Y, 0), 256, LA_TRUC).ConverToEntity)
                        ' Passing False makes CreateHeaderGird rotate the grid name 90°.
                        lst.Add(CreateHeaderGird(acDoc, New Point3d(pInsert.X + 1200, lstGrid(i).Position.Y, 0), lstGrid(i).Name, height, False))
                        If i < lstGrid.Count - 1 Then
                            ' Angle π/2 turns the dimensions so they measure vertical distances.
                            lst.Add(MatCatDam.CreateDimension(acDoc, New Point3d(pInsert.X + 700, lstGrid(i).Position.Y, 0), New Point3d(pInsert.X + 700, lstGrid(i + 1).Position.Y, 0), New Point3d(pInsert.X + 800, lstGrid(i + 1).Position.Y, 0), layer, height, Math.PI / 2))
                        End If
                    Next
                    If lstGrid.Count > 0 Then
                        lst.Add(MatCatDam.CreateDimension(acDoc, New Point3d(pInsert.X + 700, lstGrid(0).Position.Y, 0), New Point3d(pInsert.X + 700, lstGrid(lstGrid.Count - 1).Position.Y, 0), New Point3d(pInsert.X + 950, lstGrid(0).Position.Y, 0), layer, height, Math.PI / 2))
                        ' The title sits at pInsert.X + 1520, halfway between the outer axes, and
                        ' is then rotated 90° to read along the cut.
                        Dim textGrid As DBText = MatCatDam.CreatText(acDoc, "%%UMẶT CẮT " & SectionName & "-" & SectionName, 1.5 * height, New Point3d(pInsert.X + 700 + 700 + 120, (lstGrid(0).Position.Y + lstGrid(lstGrid.Count - 1).Position.Y) / 2, 0), 0.7, 256, LA_TEXT, AttachmentPoint.BottomCenter)
                        textGrid.Rotation = Math.PI / 2
                        lst.Add(textGrid)
                    End If
                End If
                ts.Commit()
            End Using
        Catch ex As Exception
            ed.WriteMessage(ex.ToString)
        End Try
        Return lst
    End Function
    ''' <summary>
    ''' Draws a grid bubble from two concentric circles of radius 84 and 74, four 25-unit ticks
    ''' outside the outer circle, and the centered name at height 70. Everything is then scaled
    ''' about pInsert.
    ''' </summary>
    Public Function CreateHeaderGird(acDoc As Document, pInsert As Point3d, NameSection As String, height As Double, Optional phuongX As Boolean = True) As List(Of Entity)
        Dim ed As Editor = acDoc.Editor
        Dim db As Database = acDoc.Database
        Dim lst As New List(Of Entity)
        Try
            Using ts As Transaction = db.TransactionManager.StartTransaction
                lst.Add(MatCatDam.DrawCirle(acDoc, pInsert, 84, LA_KHAC, 256))
                lst.Add(MatCatDam.DrawCirle(acDoc, pInsert, 74, LA_BT, 256))
                ' The ticks point up, down, left and right, starting at the outer circle's edge.
                lst.Add(MatCatDam.DrawLine(acDoc, New Point3d(pInsert.X, pInsert.Y + 84, 0), New Point3d(pInsert.X, pInsert.Y + 84 + 25, 0), 256, LA_KHAC).ConverToEntity)
                lst.Add(MatCatDam.DrawLine(acDoc, New Point3d(pInsert.X, pInsert.Y - 84, 0), New Point3d(pInsert.X, pInsert.Y - 84 - 25, 0), 256, LA_KHAC).ConverToEntity)
                lst.Add(MatCatDam.DrawLine(acDoc, New Point3d(pInsert.X - 84, pInsert.Y, 0), New Point3d(pInsert.X - 84 - 25, pInsert.Y, 0), 256, LA_KHAC).ConverToEntity)
                lst.Add(MatCatDam.DrawLine(acDoc, New Point3d(pInsert.X + 84, pInsert.Y, 0), New Point3d(pInsert.X + 84 + 25, pInsert.Y, 0), 256, LA_KHAC).ConverToEntity)
                If phuongX Then
                    lst.Add(MatCatDam.CreatText(acDoc, NameSection, 70, pInsert, 0.7, 256, LA_TEXT, AttachmentPoint.MiddleCenter))
                Else
                    Dim text As DBText = MatCatDam.CreatText(acDoc, NameSection, 70, pInsert, 0.7, 256, LA_TEXT, AttachmentPoint.MiddleCenter)
                    text.Rotation = Math.PI / 2
                    lst.Add(text)
                End If
                ts.Commit()
            End Using
        Catch ex As Exception
            ed.WriteMessage(ex.ToString)
        End Try
        ' The drawing is built at unit 62.5, so scaling by height/62.5 makes the text height match
        ' height. For example, height 125 gives factor 2, an outer radius of 168 and text height
        ' 140.
        ScaleList(lst, pInsert, height / 62.5)
        Return lst
    End Function

End Module
End Namespace

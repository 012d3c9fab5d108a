' Builds a beam-and-slab cross-section drawing in AutoCAD from a cut line and two steel plans.
' CreateMCDSection locks the document and asks for the cut line and the top-layer and bottom-layer
' steel plans. It picks one of those plans by its IsUp flag and hands everything to DrawMCD.
' DrawMCD gets the tagged beams through GetBeamInfors and builds slab rectangles with
' CreateSectionPloor, plus beam, outline, grid and steel entities, all at the origin. It turns
' them upright when the cut runs along Y, then lets the user drag the result into place; the
' module-level SectionName and height carry the label and height into each run.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports AcAp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports vallavan.Mat_Bang_Dam.MatCatDam

Namespace Mat_Bang_Dam
Partial Module CmdTaoMatCatDams

    ''' <summary>
    ''' Section label passed to DrawMCD; CreateMCDSection replaces an empty value with "1" before
    ''' drawing.
    ''' </summary>
    Public Property SectionName As Object = ""
    ''' <summary>
    ''' Section height passed to DrawMCD as a Double; CreateMCDSection raises anything below 1 to 1,
    ''' so the default 0 becomes 1.
    ''' </summary>
    Public Property height As Object = 0

    Friend Sub CreateMCDSection(ByVal xoayngang As Boolean)
        Dim acDoc As Document = AcAp.DocumentManager.MdiActiveDocument
        Dim ed = acDoc.Editor
        ' Clamp before drawing so the grid and steel builders never receive a height below 1.
        height = Math.Max(1, height)
        If String.IsNullOrEmpty(SectionName) Then SectionName = "1"
        Dim same = True
        Using acDoc.LockDocument()
            Dim ln = GetLine(ed)
            ' A missing cut line or one shorter than 10 drawing units ends the command without
            ' drawing.
            If ln Is Nothing OrElse ln.Length < 10 Then Return
            If same Then
                ed.WriteMessage("Chọn mặt bằng thép lớp trên: ")
                Dim ids = EDs.Select(ed, 0, "*")
                ' A selection of fewer than 10 objects ends the command silently; only the first
                ' plan GetPlans finds in the selection is kept.
                If ids.Count < 10 Then Return
                Dim lstt = GetPlans(ed, ids)
                If lstt.Count = 0 Then
                    System.Windows.MessageBox.Show("Không xác định được mặt bằng thép tại vị trí đã chọn. Vui lòng kiểm tra lại!", "Chương trình Mặt bằng dầm")
                    Return
                End If
                Dim plan = lstt(0)
                ed.WriteMessage("Chọn mặt bằng thép lớp dưới: ")
                ids = EDs.Select(ed, 0, "*")
                If ids.Count < 10 Then Return
                lstt = GetPlans(ed, ids)
                If lstt.Count = 0 Then
                    System.Windows.MessageBox.Show("Không xác định được mặt bằng thép tại vị trí đã chọn. Vui lòng kiểm tra lại!", "Chương trình Mặt bằng dầm")
                    Return
                End If
                Dim plan1 = lstt(0)
                lstt = New List(Of Plan) From {plan, plan1}
                ' Of the two picked plans, the first whose IsUp equals the value ln.center.inDia
                ' yields becomes the plan beams and grids are read from; the top pick is tested
                ' first, so it wins when both match.
                Dim planL = lstt.FirstOrDefault(Function(x) x.IsUp = ln.center.inDia)
                If planL Is Nothing Then
                    System.Windows.MessageBox.Show("Không xác định được mặt bằng thép tại vị trí đã chọn. Vui lòng kiểm tra lại!", "Chương trình Mặt bằng dầm")
                    Return
                End If
                ' The chosen plan goes in separately from the top and bottom plans, so DrawMCD can
                ' avoid regenerating boundaries for a plan that is also one of them.
                DrawMCD(ln, planL, plan, plan1, lstt, height, SectionName)
            Else
                ' Alternative path reading plans without a selection: it needs a plan whose IsVT
                ' matches the cut line's centre value, then takes the lowest-Level plan flagged
                ' IsUp and the lowest flagged IsDown.
                Dim lstt = GetPlans(ed, Nothing)
                If lstt.Count = 0 Then Return
                'Chuc năng cho vách , cần lấy đối tượng Lớp trên
                Dim planVT = lstt.FirstOrDefault(Function(x) x.IsVT = ln.center.inDia)
                If planVT Is Nothing Then
                    System.Windows.MessageBox.Show("Không xác định được mặt bằng thép tại vị trí đã chọn. Vui lòng kiểm tra lại!", "Chương trình Mặt bằng dầm")
                    Return
                End If
                Dim lst = lstt.OrderBy(Function(x) x.Level)
                Dim plan1 = lst.FirstOrDefault(Function(x) x.IsUp)
                ' Repeats until a plan containing the picked point, converted to WCS, is found;
                ' any answer but Yes, or a cancelled point, ends the command.
                While plan1 Is Nothing
                    If System.Windows.MessageBox.Show("Không xác định được mặt bằng thép Lớp trên/Miền trên. Bạn có muốn pick chọn lại MB thép Lớp trên/Miền trên hay không?", "Chương trình Mặt bằng dầm", System.Windows.MessageBoxButton.YesNoCancel) <> System.Windows.MessageBoxResult.Yes Then Return
                    Dim res = ed.GetPoint(vbCrLf & "Xác định tâm mặt bằng thép Lớp trên/Miền trên")
                    If res.Status <> PromptStatus.OK Then Return
                    plan1 = lstt.FirstOrDefault(Function(x) x.contains(res.Value.toWCS))
                End While
                If plan1 Is Nothing Then Return
                'Xác định mặt bằng lớp dưới hoặc miền dưới
                Dim lst2 = lstt.OrderBy(Function(x) x.Level)
                Dim plan2 = lst2.FirstOrDefault(Function(x) x.IsDown)
                While plan2 Is Nothing
                    If System.Windows.MessageBox.Show("Không xác định được mặt bằng thép Lớp dưới/Miền dưới. Bạn có muốn pick chọn lại MB thép Lớp dưới/Miền dưới hay không?", "Chương trình Mặt bằng dầm", System.Windows.MessageBoxButton.YesNoCancel) <> System.Windows.MessageBoxResult.Yes Then Return
                    Dim res = ed.GetPoint(vbCrLf & "Xác định tâm mặt bằng thép Lớp dưới/Miền dưới")
                    If res.Status <> PromptStatus.OK Then Return
                    plan2 = lstt.FirstOrDefault(Function(x) x.contains(res.Value.toWCS))
                End While
                If plan2 Is Nothing Then Return
                DrawMCD(ln, planVT, plan1, plan2, lstt, height, SectionName)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Everything is built at the origin first and then normalised and handed to a jig; p0 and cv0
    ''' are filled by GetBeamInfors, and nothing is drawn if no tagged beam qualifies.
    ''' </summary>
    Public Sub DrawMCD(ByVal ln As Line, ByVal plan As Plan, ByVal plan1 As Plan, ByVal plan2 As Plan, ByVal plans As List(Of Plan), ByVal height As Double, ByVal SectionName As String)
        Dim acDoc As Document = AcAp.DocumentManager.MdiActiveDocument
        Dim ed = acDoc.Editor
        Dim db = acDoc.Database
        Dim cv0 As Curve = Nothing
        Dim p0 = Point3d.Origin
        Dim lst As List(Of BeamInfor) = GetBeamInfors(plan, p0, cv0)
        If lst.Count = 0 Then Return
        Using tr = db.TransactionManager.StartTransaction
            ' Boundaries of all three plans must exist before the floor, beam and steel builders
            ' read them; the identity check keeps plan from being regenerated twice when it is the
            ' same object as plan1 or plan2.
            plan1.GenerateEdgeBoundaries
            plan2.GenerateEdgeBoundaries
            If Not plan Is plan1 AndAlso Not plan Is plan2 Then plan.GenerateEdgeBoundaries
            plan.GridsAndName = GridInfor.GetGrids(plan.Boundary)
            Dim phuongX = True
            ' A cut line whose X distance is smaller than its Y distance is laid out along X and
            ' rotated later; e.g. a line spanning 500 in X and 4000 in Y gives phuongX False.
            If ln.GetDistanceX(0) < ln.GetDistanceY(0) Then phuongX = False
            Dim pInsert = Point3d.Origin
            Dim cls1 As List(Of Entity) = CreateSectionPloor(acDoc, plan, ln, pInsert, phuongX)
            Dim cls As List(Of Entity) = CreateSectionBeam(acDoc, plan, p0, lst, ln, pInsert, phuongX)
            ' The outline is built from the floor and beam pieces together on layer LA_BT; cls3 is
            ' also the reference whose extreme point anchors the move below.
            Dim cls3 As List(Of Entity) = DBObjectCollections. _
             ToList(CreateBoundary(acDoc, cls1, cls, LA_BT, True)). _
             Select(Function(p) TryCast(p, Entity)).ToList
            Dim cls4 As List(Of Entity) = CreateGird(acDoc, plan, ln, pInsert, LA_DIM, SectionName, height, phuongX)
            Dim cls2 As List(Of Entity) = CreateSteel(acDoc, pInsert, plans, plan, plan1, plan2, ln, height, phuongX)
            Dim p2 = Point3d.Origin
            Dim res As List(Of Entity)
            Dim move As Boolean
            res = New List(Of Entity) From {cls3, cls4, cls2}
            ' Horizontal sections shift so the outline's first extreme X lands on X=0. Vertical
            ' ones are turned -90° about the outline's extreme Y, so the +X slab offsets from
            ' CreateSectionPloor point downward, and are then moved to the origin.
            If phuongX Then
                Dim p11 = New Point3d(FindMinMaxPointObject(cls3.ConverToObjectIdCollection)(0).X, 0, 0)
                res.MoveList(p11, p2)
            Else
                Dim lst11 = New List(Of Entity) From {cls3, cls4, cls2}
                Dim p11 = New Point3d(0, FindMinMaxPointObject(cls3.ConverToObjectIdCollection)(0).Y, 0)
                RotationObject(lst11, p11, -0.5 * Math.PI, True).ConverToEntity.MoveList(p11, p2)
            End If
            ' The cut mark on the plan is drawn before the jig runs, whatever the jig returns.
            Call CreateLineMC(acDoc, ln, SectionName, phuongX)
            Dim text = res.Where(Function(p) TypeOf p Is DBText).Select(Function(p) TryCast(p, DBText)).ToList
            ' Alignment is recomputed after the move and rotation so justified DBText sits at its
            ' alignment point.
            text.ForEach(Sub(p) p.AdjustAlignment(HostApplicationServices.WorkingDatabase))
            move = MoveDrawJigCad(acDoc, res.ConverToObjectIdCollection, p2, "Chọn điểm chèn mặt cắt")
            If move Then
                ' Only a confirmed placement advances the next section label in both steel panels;
                ' an empty box restarts at "1".
                MyCommands.theplop.txtMC.Text = If(String.IsNullOrEmpty(MyCommands.theplop.txtMC.Text), "1", Maths.Increase(SectionName, 1))
                MyCommands.thepmien.txtMC.Text = If(String.IsNullOrEmpty(MyCommands.thepmien.txtMC.Text), "1", Maths.Increase(SectionName, 1))
            End If
            tr.Commit()
        End Using
    End Sub
    ''' <summary>
    ''' Every tagged dimension in the drawing is considered, not only those inside plan. p1 returns
    ''' the lower-left bound of a clone of the plan's origin curve, or a user-picked point when the
    ''' plan has none; cv0 is set only on the first path. No tagged dimensions or a cancelled pick
    ''' give an empty list.
    ''' </summary>
    Public Function GetBeamInfors(ByVal plan As Plan, ByRef p1 As Point3d, ByRef cv0 As Curve) As List(Of BeamInfor)
        Dim acEd = ED()
        ' Only dimensions carrying extended data registered under "MIVELIA.MBD.BEA" are taken as
        ' beams.
        Dim ids = SelectAll(acEd, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA")
        If ids.Count = 0 Then
            Princ("ids=0", "")
            Return New List(Of BeamInfor)
        End If
        Dim id = plan.OriginId
        If Not id.IsNull Then
            cv0 = id.Clone
            p1 = cv0.Bounds.Value.MinPoint
        Else
            Dim res = acEd.GetPoint(vbLf & "Thiếu mặt bằng dầm sàn: ")
            If res.Status <> PromptStatus.OK Then Return New List(Of BeamInfor)
            p1 = res.Value.ToWCS
        End If
        Dim lst As New List(Of BeamInfor)
        Dim db = HostApplicationServices.WorkingDatabase
        'Phan phan cac dam thanh dam phan
        Using tr = db.TransactionManager.StartTransaction
            For Each id In ids
                ' Dimensions that are not rotated dimensions, or have no extents, are skipped.
                Dim dim0 As RotatedDimension = TryCast(tr.GetObject(id, OpenMode.ForWrite), RotatedDimension)
                If dim0 Is Nothing OrElse Not dim0.Bounds.HasValue Then Continue For
                Dim beam = BeamInfor.ReadFrom(dim0)
                ' A beam needs positive width B and height H and an axis longer than 10 units;
                ' e.g. B=220 with H=0 is dropped.
                If beam.B > 0 AndAlso beam.H > 0 AndAlso beam.Curve.Length > 10 Then
                    lst.Add(beam)
                End If
            Next
            tr.Commit()
        End Using
        Return lst
    End Function


    ''' <summary>
    ''' Turns each slab edge boundary crossed by the cut line into a ByLayer (colour 256) rectangle
    ''' on layer "Floor", spanning from the first to the last intersection point. Holes are skipped,
    ''' and a boundary crossed fewer than two times gives nothing. Any exception is written to the
    ''' editor and the rectangles made so far are returned.
    ''' </summary>
    Public Function CreateSectionPloor(ByVal acDoc As Document, ByVal plan As Plan, ByVal ln As Line, pInsert As Point3d, Optional phuongX As Boolean = True) As List(Of Entity)
        Dim ed = acDoc.Editor
        Dim db = acDoc.Database
        Dim cls = New List(Of Entity)
        Try
            Using tr = db.TransactionManager.StartTransaction
                If phuongX Then
                    For Each item In plan.EdgeBoundariesAndThicknessAnhLevel

                        Dim boundary = item.Boundary
                        Dim thick = item.Thickness
                        Dim level = item.Level
                        ' Lower floors drop by their Level below pInsert; e.g. pInsert.Y=0, Level
                        ' 100, Thickness 150 and crossings at X=2000 and 6000 give a rectangle
                        ' from (2000,-100) to (6000,-250).
                        If plan.LowerFloors.Exists(Function(x) boundary.IsEqual(x)) Then
                            Dim points = GetIntersectionTwoEntity(ln, boundary, Intersect.OnBothOperands)
                            If Not points.Count < 2 Then
                                Dim id = DrawRectang(acDoc, New Point3d(points(0).X, pInsert.Y - level, 0), New Point3d(points(points.Count - 1).X, pInsert.Y - thick - level, 0), 256, "Floor")
                                cls.Add(id.ConverToEntity)
                            End If
                        ElseIf Not plan.Holes.Exists(Function(x) boundary.IsEqual(x)) Then
                            Dim points = GetIntersectionTwoEntity(ln, boundary, Intersect.OnBothOperands)
                            If Not points.Count < 2 Then
                                Dim d = points(0).X - pInsert.X
                                Dim id = DrawRectang(acDoc, New Point3d(points(0).X, pInsert.Y, 0), New Point3d(points(points.Count - 1).X, pInsert.Y - thick, 0), 256, "Floor")
                                cls.Add(id.ConverToEntity)
                            End If
                        End If
                    Next
                Else
                    ' The vertical layout repeats the same sizes along +X and spans the Y values
                    ' of the crossings; the -90° turn in DrawMCD brings +X to -Y.
                    For Each item In plan.EdgeBoundariesAndThicknessAnhLevel

                        Dim boundary = item.Boundary
                        Dim thick = item.Thickness
                        Dim level = item.Level
                        If plan.LowerFloors.Exists(Function(x) boundary.IsEqual(x)) Then
                            Dim points = GetIntersectionTwoEntity(ln, boundary, Intersect.OnBothOperands)
                            If Not points.Count < 2 Then
                                Dim id = DrawRectang(acDoc, New Point3d(pInsert.X + level, points(0).Y, 0), New Point3d(pInsert.X + thick + level, points(points.Count - 1).Y, 0), 256, "Floor")
                                cls.Add(id.ConverToEntity)
                            End If
                        ElseIf Not plan.Holes.Exists(Function(x) boundary.IsEqual(x)) Then
                            Dim points = GetIntersectionTwoEntity(ln, boundary, Intersect.OnBothOperands)
                            If Not points.Count < 2 Then
                                Dim d = points(0).X - pInsert.X
                                Dim id = DrawRectang(acDoc, New Point3d(pInsert.X, points(0).Y, 0), New Point3d(pInsert.X + thick, points(points.Count - 1).Y, 0), 256, "Floor")
                                cls.Add(id.ConverToEntity)
                            End If
                        End If
                    Next
                End If
                tr.Commit()
            End Using


        Catch ex As Exception
            ed.WriteMessage(ex.ToString)
        End Try
        Return cls
    End Function

End Module

End Namespace

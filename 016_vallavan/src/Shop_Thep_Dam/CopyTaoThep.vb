' Offers three AutoCAD commands that work on selected rebar curves. The two copy commands run a
' two-step selection: a sample sets the layers and the bars are picked from those layers. GetSTS
' then turns the bars into SteelSegment objects whose new curves are moved to the origin, dragged
' with a jig and appended to the drawing. The dimensioned copy command also gives each leg a
' text-only dimension. DimThep2 dimensions the selected curves where they lie, reshaping them
' first by the block name in their stored steel data. The CP helpers supply defaults for new bar
' data by reading the shared Tao_Thep form, and every command first initialises the dimension
' style whose name it later looks up.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Tao_Thep
Imports vallavan.sxBasic.VbLanguageExts

Namespace Shop_Thep_Dam
Public Class CopyTaoThep
    ''' <summary>
    ''' Copies the picked bars without dimensions. The flow is: sample selection, filtered
    ''' selection, GetSTS, move to origin, jig, then append.
    ''' </summary>
    <CommandMethod("CCT_VALLAVAN_KHONG_DIM")>
    Public Sub GhiChuThep2()
        Khoi_Tao_sxcad()
        Dim Hchu As Double = cao_chu_form_tao_thep()

        ' The dimension scale is the text height divided by 2.5. For example, Hchu 250 gives 100,
        ' and the style name becomes the shop prefix followed by "100".
        Dim TyLeCao As Double = Hchu / 2.5
        ' The style must be created here, before any lookup by name; CCT_VALLAVAN and DTS_VALLAVAN
        ' later search for it.
        Khoi_Tao_Dim_Style_Form_TaoThep(TyLeCao)
        Dim DimStyleName As String = SYS_DIMSTYLE_SHOP_SXC & CStr(TyLeCao)

        ' This first pick is only a sample. Its entities are read to collect their layer names and
        ' are never changed.
        EDs.WriteLine("Chọn mẫu Layer thép cần Copy", "")
        Dim ids = EDs.Select(Curs.Editor, 0, "*line,arc")
        Dim Lys As New List(Of String)
        If (ids.Count > 0) Then
            Using trans As Transaction = Curs.Start(Nothing)
                Dim ents As List(Of Entity) = ids.Select(Function(x) trans.GetObject(x, OpenMode.ForRead)).Cast(Of Entity).ToList()
                ' Distinct keeps each layer name once, however many sample curves share it.
                Lys = ents.Select(Function(x) x.Layer).Distinct.ToList
            End Using
        End If

        EDs.WriteLine("Chọn Line/Pline/Arc thép", "")
        ' Filters by entity type (group 0) and, when the sample gave layers, by layer (group 8) as
        ' a comma-joined list. An empty sample therefore leaves the second pick unfiltered by
        ' layer.
        Dim ents1 = If(Lys.Count > 0, EDs.Select(Curs.Editor, 0, "*line,arc", 8, String.Join(",", Lys)),
                        EDs.Select(Curs.Editor, 0, "*line,arc"))
        If ents1.Count = 0 Then
            NorlazoLoi("Bạn chưa chọn đối tượng thép!")
            Exit Sub
        End If
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        ' The document lock and the transaction wrap every edit below. Nothing reaches the drawing
        ' unless the Commit at the end runs.
        Using ln = doc.LockDocument
            Using trans As Transaction = Curs.Start(Nothing)
                Dim ents As List(Of Entity) = ents1.Select(Function(x) trans.GetObject(x, OpenMode.ForRead)).Cast(Of Entity).ToList()
                Dim ThepCatDams = GetSTS(ents)

                ' Exiting here leaves the Using block without Commit, so the transaction is
                ' disposed and nothing is written.
                If ThepCatDams.Count = 0 Then NorlazoLoi("Không tìm thấy thanh thép nào!") : Exit Sub

                'Di chuyển về gốc tọa độ 0,0
                Dim cvs = ThepCatDams.Select(Function(x) x.Curve).ToCollection
                ' The extents cover all bar curves together, so the whole group moves as one block
                ' and keeps its internal spacing.
                Dim cvsExt = DBObjectCollections.GetExtents(cvs)
                Dim midCenter = Mat_Bang_Dam.GeometryExtensions.MiddleCenter(cvsExt)
                For Each ent As Entity In cvs
                    ' Shifting by minus the middle-center point makes that point the origin. A
                    ' later displacement by the jig point then lands it exactly there. For
                    ' example, with a middle-center of (2000,2200) and a pick at (5000,0), the net
                    ' move is (3000,-2200).
                    ent.TransformBy(Matrix3d.Displacement(-midCenter.GetAsVector))
                Next
                Dim basept1 = midCenter
                Dim newpt1 = midCenter
                Dim s1 As String = ""
                ' The jig updates newpt1 with the picked point. On any status other than OK, no
                ' curve is appended, although Commit still runs.
                If Mat_Bang_Dam.Jigs.JigTranslationWithBasePoint(cvs, newpt1, "", s1, "Xác định vị trí") = PromptStatus.OK Then
                    For Each ent As Entity In cvs
                        ent.TransformBy(Matrix3d.Displacement(newpt1.GetAsVector))
                        Dim cv = TryCast(ent, Curve)
                        If sxBasic.VbLanguageExts.IsNN(cv) Then
                        End If
                    Next
                    ' Appends the moved curves within this transaction. The originally selected
                    ' curves stay where they were.
                    cvs.ToDatabase
                End If

                trans.Commit()
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Same as CCT_VALLAVAN_KHONG_DIM, but each leg of every placed bar also gets a text-only length
    ''' dimension.
    ''' </summary>
    <CommandMethod("CCT_VALLAVAN")>
    Public Sub GhiChuThep_coDim()
        ' Initialisation and the selection steps match the command without dimensions. Only the
        ' placement block below differs.
        Khoi_Tao_sxcad()
        Dim Hchu As Double = cao_chu_form_tao_thep()

        Dim TyLeCao As Double = Hchu / 2.5
        Khoi_Tao_Dim_Style_Form_TaoThep(TyLeCao)
        Dim DimStyleName As String = SYS_DIMSTYLE_SHOP_SXC & CStr(TyLeCao)

        EDs.WriteLine("Chọn mẫu Layer thép cần Copy", "")
        Dim ids = EDs.Select(Curs.Editor, 0, "*line,arc")
        Dim Lys As New List(Of String)
        If (ids.Count > 0) Then
            Using trans As Transaction = Curs.Start(Nothing)
                Dim ents As List(Of Entity) = ids.Select(Function(x) trans.GetObject(x, OpenMode.ForRead)).Cast(Of Entity).ToList()
                Lys = ents.Select(Function(x) x.Layer).Distinct.ToList
            End Using
        End If

        EDs.WriteLine("Chọn Line/Pline/Arc thép", "")
        Dim ents1 = If(Lys.Count > 0, EDs.Select(Curs.Editor, 0, "*line,arc", 8, String.Join(",", Lys)),
                        EDs.Select(Curs.Editor, 0, "*line,arc"))
        If ents1.Count = 0 Then
            ' Unlike the command without dimensions, an empty pick here is reported with a plain
            ' editor message.
            EDs.WriteLine("Bạn chưa chọn đối tượng thép!", "")
            Exit Sub
        End If
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using ln = doc.LockDocument
            Using trans As Transaction = Curs.Start(Nothing)
                Dim ents As List(Of Entity) = ents1.Select(Function(x) trans.GetObject(x, OpenMode.ForRead)).Cast(Of Entity).ToList()
                Dim ThepCatDams = GetSTS(ents)

                If ThepCatDams.Count = 0 Then NorlazoLoi("Không tìm thấy thanh thép nào!") : Exit Sub

                'Di chuyển về gốc tọa độ 0,0
                Dim cvs = ThepCatDams.Select(Function(x) x.Curve).ToCollection
                Dim cvsExt = DBObjectCollections.GetExtents(cvs)
                Dim middleCenter = Mat_Bang_Dam.GeometryExtensions.MiddleCenter(cvsExt)
                For Each ent As Entity In cvs
                    ent.TransformBy(Matrix3d.Displacement(-middleCenter.GetAsVector))
                Next
                Dim basept = middleCenter
                Dim newpt = basept
                Dim s1 As String = ""
                If Mat_Bang_Dam.Jigs.JigTranslationWithBasePoint(cvs, newpt, "", s1, "Xác định vị trí") = PromptStatus.OK Then
                    ' Finds the style by the name built from TyLeCao. This works only because
                    ' Khoi_Tao_Dim_Style_Form_TaoThep ran earlier in this command.
                    Dim dimid = Tbls.Search(Curs.Database, DimStyleName, Tbls.TBType.DimStyle)
                    Dim dds As New DBObjectCollection
                    For Each ent As Entity In cvs
                        ' Each curve is moved to the picked point before its vertices are read, so
                        ' the dimensions are built at the final position.
                        ent.TransformBy(Matrix3d.Displacement(newpt.GetAsVector))
                        Dim cv = TryCast(ent, Curve)
                        If sxBasic.VbLanguageExts.IsNN(cv) Then
                            Dim pt3ds = cv.Coordinates
                            If pt3ds.Count > 1 Then
                                ' Each pair of consecutive vertices is one leg, so n vertices give
                                ' n-1 dimensions. For example, a three-vertex L bar gets two
                                ' dimensions.
                                For i As Integer = 0 To pt3ds.Count - 2
                                    Dim sp = pt3ds(i)
                                    Dim ep = pt3ds(i + 1)

                                    ' The rotation equals the leg angle and the dimension line
                                    ' point is the leg midpoint at fraction 0.5. The dimension
                                    ' therefore runs along the bar itself with no offset.
                                    Dim dim1 As New RotatedDimension(mdl_ve.GetAngleTo(sp, ep), sp, ep,
                                        mdl_ve.MidPointTo(sp, ep, 0.5), "", dimid)

                                    ' Arrow blocks are set to null ids, and both dimension lines
                                    ' and both extension lines are suppressed, so only the
                                    ' measurement text remains visible.
                                    dim1.Dimblk1 = New ObjectId
                                    dim1.Dimblk2 = New ObjectId
                                    dim1.Dimblk = New ObjectId
                                    dim1.Dimsd1 = True
                                    dim1.Dimsd2 = True
                                    dim1.Dimse1 = True
                                    dim1.Dimse2 = True

                                    ' Rounding comes from the LamtronL choice on the Tao_Thep
                                    ' form. A missing form, a missing selection or non-numeric
                                    ' text leaves it at 0.
                                    Dim lamtron1 As Integer = 0
                                    Try
                                        If Tao_Thep.MyCommands._TaoThepWPF IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue IsNot Nothing Then
                                            Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString, lamtron1)
                                        End If
                                    Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                        lamtron1 = 0
                                    End Try

                                    ' Only a positive value overrides the style's rounding. For
                                    ' example, a selection of "5" shows a length of 1233 as 1235.
                                    If lamtron1 > 0 Then dim1.Dimrnd = lamtron1

                                    ' An empty override string makes AutoCAD display the measured
                                    ' length.
                                    dim1.DimensionText = "" '<>
                                    dds.Add(dim1)
                                Next
                            End If
                        End If
                    Next

                    ' Dimensions and curves are appended only when the jig returned OK, so a
                    ' cancel leaves the drawing unchanged.
                    dds.ToDatabase
                    cvs.ToDatabase
                End If
                trans.Commit()
            End Using
        End Using

    End Sub


    ''' <summary>
    ''' Dimensions the selected curves where they lie, with no copy and no jig. The stored steel
    ''' data can reshape the curve that gets measured, but the entity in the drawing is never
    ''' changed.
    ''' </summary>
    <CommandMethod("DTS_VALLAVAN")>
    Public Sub DimThep2()
        Khoi_Tao_sxcad()
        Dim Hchu As Double = cao_chu_form_tao_thep()

        Dim TyLeCao As Double = Hchu / 2.5
        Khoi_Tao_Dim_Style_Form_TaoThep(TyLeCao)
        Dim DimStyleName As String = SYS_DIMSTYLE_SHOP_SXC & CStr(TyLeCao)

        EDs.WriteLine("Chọn mẫu Line/Pline/Arc thép", "")
        Dim ids = EDs.Select(Curs.Editor, 0, "*line,arc")
        ' An empty pick ends the command before the document is locked.
        If ids.Count = 0 Then
            EDs.WriteLine("Bạn chưa chọn đối tượng thép!", "")
            Exit Sub
        End If
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Using ln As DocumentLock = doc.LockDocument
            Using trans As Transaction = Curs.Start(Nothing)
                Dim ents As List(Of Entity) = ids.Select(Function(x) trans.GetObject(x, OpenMode.ForRead)).Cast(Of Entity).ToList()
                Dim DimStyleId = Tbls.Search(Curs.Database, DimStyleName, Tbls.TBType.DimStyle)

                Dim jigents As New DBObjectCollection
                For Each ent As Entity In ents
                    Dim cv = TryCast(ent, Curve)
                    ' Keeps the vertices of the curve as drawn; the width dimension at the end
                    ' needs them after cv may have been replaced.
                    Dim pt3dC = cv.Coordinates
                    ' The stored block name decides which of the three reshaping steps apply. The
                    ' checks are substring tests, and each later step works on the curve left by
                    ' the previous one.
                    Dim sInfor = Mat_Bang_Dam.SteelInfor.ReadFrom(cv)

                    '===Fix Tay kim ngu nhu Block THep================================================
                    If sxBasic.VbLanguageExts.IsNN(sInfor) AndAlso Not String.IsNullOrEmpty(sInfor.Block) AndAlso
                        sInfor.Block.Contains("14") Then
                        ' For a block name containing "14", the curve is replaced by the rectangle
                        ' that FindRotatedRectangle fits to its vertices.
                        cv = RectangleHelper.FindRotatedRectangle(Mat_Bang_Dam.Curves.Coordinates(cv).OfType(Of Point3d))
                    End If
                    If sxBasic.VbLanguageExts.IsNN(cv) Then
                    End If
                    '===Fix Thep 9===========================================================
                    If sxBasic.VbLanguageExts.IsNN(sInfor) AndAlso Not String.IsNullOrEmpty(sInfor.Block) AndAlso (sInfor.Block.Contains("9") OrElse sInfor.Block.Contains("6")) Then
                        Try
                            ' Explodes the curve, drops arcs, joins the remaining pieces with
                            ' tolerance 3 and keeps the longest result.
                            Dim pline = DBObjectCollections.ToList(Of Curve)(Mat_Bang_Dam.Curves.Explode(cv), Nothing).RemoveArcs(0.1).TryCombine(False, 3).OfType(Of Curve).OrderBy(Function(x) Mat_Bang_Dam.Curves.Length(x)).LastOrDefault
                            ' The joined result is accepted only when it is longer than 65% of the
                            ' original. For example, with an original of 2000, a result of 1400
                            ' passes (above 1300) and 1200 does not.
                            If pline IsNot Nothing AndAlso (Mat_Bang_Dam.Curves.Length(pline) > 0.65 * Mat_Bang_Dam.Curves.Length(cv)) Then
                                cv = pline.Flatten
                            End If
                        Catch
                        End Try

                    End If
                    '===Fix Gioang Thep 3===========================================================
                    If sxBasic.VbLanguageExts.IsNN(sInfor) AndAlso Not String.IsNullOrEmpty(sInfor.Block) AndAlso
                        sInfor.Block.Contains("3") Then
                        ' Any failure in this block leaves cv as it was before the step.
                        Try
                            Dim pt3ds = cv.Coordinates
                            If pt3ds.Count > 1 Then
                                Dim xmin As Double = pt3ds(0).X
                                Dim xmax As Double = pt3ds(0).X
                                Dim ymin As Double = pt3ds(0).Y
                                Dim ymax As Double = pt3ds(0).Y

                                For Each pt As Point3d In pt3ds
                                    If pt.X < xmin Then xmin = pt.X
                                    If pt.X > xmax Then xmax = pt.X
                                    If pt.Y < ymin Then ymin = pt.Y
                                    If pt.Y > ymax Then ymax = pt.Y
                                Next

                                Dim dx = xmax - xmin
                                Dim dy = ymax - ymin

                                ' Replaces the bar with one straight line along the longer side of
                                ' its vertex bounding box. The line sits at the first vertex's Y
                                ' (or X) with Z set to 0, and a tie goes to horizontal.
                                If dx >= dy Then
                                    ' For example, vertices (0,0), (10,5) and (500,8) give dx 500
                                    ' and dy 8, so the line runs from (0,0) to (500,0).
                                    Dim sp = New Point3d(xmin, pt3ds(0).Y, 0)
                                    Dim ep = New Point3d(xmax, pt3ds(0).Y, 0)

                                    cv = New Line(sp, ep)
                                Else
                                    Dim sp = New Point3d(pt3ds(0).X, ymin, 0)
                                    Dim ep = New Point3d(pt3ds(0).X, ymax, 0)
                                    cv = New Line(sp, ep)
                                End If
                            End If
                        Catch
                        End Try
                    End If
                    '=================================================
                    Dim pt3dN = cv.Coordinates
                    If pt3dN.Count > 1 Then
                        For i As Integer = 0 To pt3dN.Count - 2
                            Dim sp = pt3dN(i)
                            Dim ep = pt3dN(i + 1)

                            ' Legs shorter than 50 in plan get no dimension. This skips short
                            ' pieces such as bends and hook ends.
                            If Mat_Bang_Dam.Coords.Dist2d(sp, ep) < 50 Then
                                Continue For
                            End If

                            ' Built the same way as in CCT_VALLAVAN: aligned with the leg, placed
                            ' on its midpoint, text only.
                            Dim dim1 As New RotatedDimension(mdl_ve.GetAngleTo(sp, ep), sp, ep,
                                                             mdl_ve.MidPointTo(sp, ep, 0.5), "", DimStyleId)

                            dim1.Dimblk1 = New ObjectId
                            dim1.Dimblk2 = New ObjectId
                            dim1.Dimblk = New ObjectId
                            dim1.Dimsd1 = True
                            dim1.Dimsd2 = True
                            dim1.Dimse1 = True
                            dim1.Dimse2 = True

                            Dim lamtron1 As Integer = 0
                            Try
                                If Tao_Thep.MyCommands._TaoThepWPF IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue IsNot Nothing Then
                                    Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString, lamtron1)
                                End If
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                lamtron1 = 0
                            End Try

                            If lamtron1 > 0 Then dim1.Dimrnd = lamtron1


                            dim1.DimensionText = "" '<>

                            jigents.Add(dim1)
                        Next

                        '===also dim for Dai14 width=========
                        If sxBasic.VbLanguageExts.IsNN(sInfor) AndAlso Not String.IsNullOrEmpty(sInfor.Block) AndAlso
                        sInfor.Block.Contains("14") AndAlso pt3dC.Count > 1 Then
                            ' Starts from the point that Near returns from the reshaped vertices
                            ' for the original first vertex.
                            Dim c1 = pt3dC(0).Near(pt3dN)
                            ' Runs M units in the direction from the original second vertex toward
                            ' the first. For example, first (0,0), second (100,0) and M 200 give
                            ' an end point 200 to the left of c1.
                            Dim ep = c1 + pt3dC(1).GetVectorTo(pt3dC(0)).GetNormal * CDbl(sInfor.M)
                            Dim dim1 As New RotatedDimension(mdl_ve.GetAngleTo(c1, ep), c1, ep,
                                                             mdl_ve.MidPointTo(c1, ep, 0.5), "", DimStyleId)

                            dim1.Dimblk1 = New ObjectId
                            dim1.Dimblk2 = New ObjectId
                            dim1.Dimblk = New ObjectId
                            dim1.Dimsd1 = True
                            dim1.Dimsd2 = True
                            dim1.Dimse1 = True
                            dim1.Dimse2 = True

                            Dim lamtron1 As Integer = 0
                            Try
                                If Tao_Thep.MyCommands._TaoThepWPF IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL IsNot Nothing AndAlso Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue IsNot Nothing Then
                                    Integer.TryParse(Tao_Thep.MyCommands._TaoThepWPF.LamtronL.SelectedValue.ToString, lamtron1)
                                End If
                            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                                lamtron1 = 0
                            End Try
                            If lamtron1 > 0 Then dim1.Dimrnd = lamtron1

                            dim1.DimensionText = "" '<>
                            jigents.Add(dim1)
                        End If
                    End If
                Next
                ' All collected dimensions are appended together, and one Commit writes them.
                jigents.ToDatabase
                trans.Commit()
            End Using
        End Using

    End Sub
    ''' <summary>
    ''' Groups the exploded pieces of the selection into bars and returns one SteelSegment per
    ''' connected group. Each segment records its longest piece, its nearest reference curves above
    ''' and below, a representative curve and the steel data written onto that curve.
    ''' </summary>
    Public Function GetSTS(ByVal ents As List(Of Entity)) As List(Of SteelSegment)
        ' Pieces whose ends lie within 10 of each other count as connected when the groups are
        ' built.
        Dim Tolerance As Double = 10
        Dim cvList = DBObjectCollections.ToList(Of Curve)(ents, Nothing)

        ' c is the tolerance of 1 used for level checks, duplicate tests and vertex cleanup below.
        Dim c As Double = 1
        ' Keeps curves whose start and end Y differ by at most 1, that is, level curves.
        Dim cvListY = cvList.Where(Function(x) Mat_Bang_Dam.Maths.Eq(x.StartPoint.Y, x.EndPoint.Y, c)).ToList

        ' The level curves are kept only if they are longer than 1 and lie on a layer from
        ' Defs.LayerBT. They serve as the reference lines above and below each bar.
        Dim cvListCungLayer = cvListY.Where(Function(x) Defs.LayerBT().Any(Function(s) Mat_Bang_Dam.Maths.Eq(s, x.Layer)) AndAlso Mat_Bang_Dam.Curves.Length(x) > 1).ToList

        Dim cvListNew As List(Of Curve) = cvListCungLayer.OrderBy(Function(x) x.StartPoint.Y).ToList

        '{second Step: Prepare}=========================================================

        '===Group steelinfor===========================================================================
        Dim SteelInfors = ents.Select(Function(x) Mat_Bang_Dam.SteelInfor.ReadFrom(x)).Where(Function(x) x.DK.CDouble(0) > 1).ToList
        ' Every selected entity is exploded, and grouping works on these pieces rather than on the
        ' selected entities.
        Dim allcuvestemp = DBObjectCollections.ToList(Of Curve)(CmdTaoMatCatDams.Explode(ents.ToCollection), Nothing)

        'Them ta y/ trung lap
        Dim heightCurves = New List(Of Curve)
        Dim ExplodeLines = New List(Of Curve)

        For Each ln In allcuvestemp
            ' A piece already used as the overlapping partner of an earlier piece is skipped, so
            ' each overlapping pair is handled once.
            If heightCurves.Contains(ln) Then
                Continue For
            End If

            ' Overlap is tested in both directions with tolerances 1 and 0.01, and the first match
            ' wins.
            Dim ln1 = allcuvestemp.FirstOrDefault(Function(x) x IsNot ln AndAlso
                                                                  (x.IsOverrideTo(ln, c, 0.01) OrElse
                                                                   ln.IsOverrideTo(x, c, 0.01)))
            If ln1 Is Nothing Then
                ' A piece without overlap is stored unless a piece equal to it within 1 is already
                ' stored, which removes exact duplicates.
                If Not ExplodeLines.Any(Function(x) InsertSteelsAuto.Eq(x, ln, c)) Then ExplodeLines.Add(ln)
                Continue For
            End If

            heightCurves.Add(ln1)

            Dim ls = New List(Of Curve) From {ln, ln1}
            ' Both pieces are broken at all four endpoints. Storing only the new pieces means a
            ' shared overlapping stretch ends up in the list once.
            Dim pls = ls.BreakInSetWithPoints(New List(Of Point3d) From {ln.StartPoint, ln.EndPoint,
                                      ln1.StartPoint, ln1.EndPoint}, 0.001)

            For Each pl In pls
                If Not ExplodeLines.Any(Function(x) InsertSteelsAuto.Eq(x, pl, c)) Then ExplodeLines.Add(pl)
            Next

        Next
        Dim ThepCatDams As New List(Of SteelSegment)
        Dim heightCurves2 = New List(Of Curve)

        For Each pl9 In ExplodeLines
            ' A piece already placed in an earlier group is skipped, so each piece belongs to at
            ' most one bar.
            If heightCurves2.Contains(pl9) Then
                Continue For
            End If

            ' The search covers only pieces not yet grouped, using the connection tolerance of 10.
            Dim Pls1 = pl9.FindConnected1(ExplodeLines.Except(heightCurves2), Tolerance)
            If Not Pls1.Contains(pl9) Then
                Pls1.Add(pl9)
            End If
            ' Marks every member of this group as used before the next seed is taken.
            Mat_Bang_Dam.ListExtensions.Add(heightCurves2, Pls1)
            ' Sorting by negative length puts the longest piece first.
            Dim cvMax = Pls1.OrderBy(Function(x) -Mat_Bang_Dam.Curves.Length(x)).FirstOrDefault

            If cvMax Is Nothing Then Continue For
            ' Of the reference curves whose midpoints lie above the longest piece, the one with
            ' the closest midpoint is taken. The result is Nothing when none exists, and cvDown is
            ' chosen the same way below.
            Dim cvUp = cvListNew.Where(Function(x) Mat_Bang_Dam.Curves.MidPoint(x).Y > Mat_Bang_Dam.Curves.MidPoint(cvMax).Y).
                                OrderBy(Function(x) Mat_Bang_Dam.Coords.Dist2d(Mat_Bang_Dam.Curves.MidPoint(x), Mat_Bang_Dam.Curves.MidPoint(cvMax))).
                                FirstOrDefault
            Dim cvDown = cvListNew.Where(Function(x) Mat_Bang_Dam.Curves.MidPoint(x).Y < Mat_Bang_Dam.Curves.MidPoint(cvMax).Y).
                                OrderBy(Function(x) Mat_Bang_Dam.Coords.Dist2d(Mat_Bang_Dam.Curves.MidPoint(x), Mat_Bang_Dam.Curves.MidPoint(cvMax))).
                                FirstOrDefault

            ' The default steel data comes from the form through the CP helpers. SLA is the
            ' product of the two counts; for example, 2 members with 4 bars each give "8".
            Dim ThepCatDam As New SteelSegment With {.Elevation = cvMax.MidPoint.Y,
                                                   .CVS = New List(Of Curve),
                                                   .CVMax = cvMax,
                                                   .CBTUp = cvUp,
                                                   .CBTDown = cvDown,
                                                   .SteelInfor = New Mat_Bang_Dam.SteelInfor With {
                                                        .CauKien = CPTenCK(), .SL1 = CStr(CPSL1()),
                                                        .SLA = CStr(CPSLCK() * CPSL1()), .DK = CStr(CPDK()), .SH = CPSH()}}
            For Each lnx In Pls1
                ' Clones are stored, and pieces equal within 1 are added once.
                If Not ThepCatDam.CVS.Any(Function(x) InsertSteelsAuto.Eq(x, lnx, c)) Then
                    ThepCatDam.CVS.Add(lnx.Clone)
                End If
            Next
            '===Also detect Tay kim ngu khu vuc nay neu nhu thep nay khong co trong SteelInfor==========
            Dim _cnt As Integer = Pls1.OfType(Of Arc).Count
            ' Looks for stored steel data whose curve midpoint lies within 50 of any piece's
            ' midpoint.
            Dim cstemp = SteelInfors.FirstOrDefault(Function(x) x.Curve IsNot Nothing AndAlso
                                                           Pls1.Any(Function(cv) cv.MidPoint.DistanceTo(x.Curve.MidPoint) < 50))

            Dim isdai14 As Boolean = False
            If cstemp IsNot Nothing AndAlso Not String.IsNullOrEmpty(cstemp.Block) Then
                ' When that data names a block, only an exact "TH.14" match selects the rectangle
                ' path. Without such data, a group with four or more arcs is taken as that shape,
                ' for example a rectangle with four rounded corners.
                isdai14 = Mat_Bang_Dam.Maths.Eq(cstemp.Block, "TH.14")
            Else
                isdai14 = _cnt >= 4
            End If
            Try
                If isdai14 Then
                    ' The rectangle path reads the selected curve lying within 5 of the longest
                    ' piece's midpoint, because the exploded pieces no longer carry the full
                    ' outline.
                    Dim origincurve = ents.OfType(Of Curve).FirstOrDefault(
                    Function(x) AnalyzerSteels.MinDist(cvMax.MidPoint, x, False) < 5)
                    If origincurve IsNot Nothing Then
                        Dim pts_TayKimNgu = origincurve.Coordinates.OfType(Of Point3d)
                        Dim styleCurve = RectangleHelper.FindRotatedRectangle(pts_TayKimNgu)
                        If styleCurve IsNot Nothing Then
                            ThepCatDam.Curve = styleCurve
                        Else
                            ThepCatDam.Curve = origincurve.Clone
                        End If
                    Else
                        ThepCatDam.Curve = cvMax
                    End If
                Else
                    ' Otherwise arcs are dropped, the pieces are joined with the connection
                    ' tolerance, and the longest joined curve represents the bar.
                    ThepCatDam.Curve = TryCast(ThepCatDam.CVS.RemoveArcs(0.1).TryCombine(False, Tolerance).OfType(Of Curve).
                        OrderBy(Function(x) Mat_Bang_Dam.Curves.Length(x)).LastOrDefault, Curve)
                End If
            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
            '=The Winner==========================================
            If ThepCatDam.Curve Is Nothing Then ThepCatDam.Curve = cvMax
            ' CurveFull keeps an unflattened copy of the chosen curve before the cleanup below.
            ThepCatDam.CurveFull = ThepCatDam.Curve.Clone
            '========================================================================

            If Not isdai14 Then
                ' Rectangle-shaped bars keep their curve as chosen; all others are flattened and
                ' cleaned up.
                ThepCatDam.Curve = ThepCatDam.CurveFull.Flatten

                '=============================================
                Dim pex = ThepCatDam.Curve.Coordinates

                If pex.Count > 2 Then
                    Dim pex_new = pex.RemoveStraight(0.1).RemoveDuplicate(c)

                    ' The vertices are rewritten only when the cleanup returned fewer points than
                    ' the curve had.
                    If pex_new.Count < pex.Count Then Mat_Bang_Dam.Coords.Set(ThepCatDam.Curve, pex_new, Nothing)
                End If
            End If

            '=============================================================
            If sxBasic.VbLanguageExts.IsNN(cvUp) AndAlso sxBasic.VbLanguageExts.IsNN(cvDown) Then
                ' IsUp compares the longest piece's midpoint with the average start Y of the two
                ' reference curves. For example, with references at 500 and 0, a bar at Y 450 is
                ' up and one at 40 is not; without both references IsUp keeps its default.
                ThepCatDam.IsUp = cvMax.MidPoint.Y > 0.5 * (cvUp.StartPoint.Y + cvDown.StartPoint.Y)
            End If

            FindMatchSteel(ThepCatDam.SteelInfor, ThepCatDam.Curve)
            ' Stored data whose curve midpoint lies within 1 of the final curve is carried over to
            ' the copy when its DK exceeds 1. Otherwise the form-based data is saved.
            Dim sinfot = SteelInfors.FirstOrDefault(Function(x) AnalyzerSteels.MinDist(x.Curve.MidPoint, ThepCatDam.Curve, False) < 1)
            If sxBasic.VbLanguageExts.IsNN(sinfot) AndAlso CDbl(sinfot.DK) > 1 Then
                sinfot.SaveTo(ThepCatDam.Curve)
            Else
                ThepCatDam.SteelInfor.SaveTo(ThepCatDam.Curve)
            End If
            ' Colour index 256 makes the curve take its colour from the layer set on the next
            ' line.
            ThepCatDam.Curve.ColorIndex = 256
            ThepCatDam.Curve.SetLayer(LA_TC())
            ThepCatDams.Add(ThepCatDam)

        Next
        Return ThepCatDams
    End Function
    ''' <summary>
    ''' Runs the same grouping as GetSTS but without rectangle detection. Every group is represented
    ''' by its longest joined, arc-free curve, which is then flattened and cleaned.
    ''' </summary>
    Public Function GetSTS_cu(ByVal ents As List(Of Entity)) As List(Of SteelSegment)
        Dim Tolerance As Double = 10
        Dim cvList = DBObjectCollections.ToList(Of Curve)(ents, Nothing)

        Dim c As Double = 1
        Dim cvListY = cvList.Where(Function(x) Mat_Bang_Dam.Maths.Eq(x.StartPoint.Y, x.EndPoint.Y, c)).ToList

        Dim cvListCungLayer = cvListY.Where(Function(x) Defs.LayerBT().Any(Function(s) Mat_Bang_Dam.Maths.Eq(s, x.Layer)) AndAlso Mat_Bang_Dam.Curves.Length(x) > 1).ToList

        Dim cvListNew As List(Of Curve) = cvListCungLayer.OrderBy(Function(x) x.StartPoint.Y).ToList

        '{second Step: Prepare}=========================================================

        '===Group steelinfor===========================================================================
        Dim SteelInfors = ents.Select(Function(x) Mat_Bang_Dam.SteelInfor.ReadFrom(x)).Where(Function(x) x.DK.CDouble(0) > 1).ToList
        Dim allcuvestemp = DBObjectCollections.ToList(Of Curve)(CmdTaoMatCatDams.Explode(ents.ToCollection), Nothing)

        'Them ta y/ trung lap
        Dim heightCurves = New List(Of Curve)
        Dim ExplodeLines = New List(Of Curve)

        For Each ln In allcuvestemp
            If heightCurves.Contains(ln) Then
                Continue For
            End If

            Dim ln1 = allcuvestemp.FirstOrDefault(Function(x) x IsNot ln AndAlso
                                                                  (x.IsOverrideTo(ln, c, 0.01) OrElse
                                                                   ln.IsOverrideTo(x, c, 0.01)))
            If ln1 Is Nothing Then
                If Not ExplodeLines.Any(Function(x) InsertSteelsAuto.Eq(x, ln, c)) Then ExplodeLines.Add(ln)
                Continue For
            End If

            heightCurves.Add(ln1)

            Dim ls = New List(Of Curve) From {ln, ln1}
            Dim pls = ls.BreakInSetWithPoints(New List(Of Point3d) From {ln.StartPoint, ln.EndPoint,
                                      ln1.StartPoint, ln1.EndPoint}, 0.001)

            For Each pl In pls
                If Not ExplodeLines.Any(Function(x) InsertSteelsAuto.Eq(x, pl, c)) Then ExplodeLines.Add(pl)
            Next

        Next
        Dim ThepCatDams As New List(Of SteelSegment)
        Dim heightCurves2 = New List(Of Curve)

        For Each pl9 In ExplodeLines
            If heightCurves2.Contains(pl9) Then
                Continue For
            End If

            Dim Pls1 = pl9.FindConnected1(ExplodeLines.Except(heightCurves2), Tolerance)
            If Not Pls1.Contains(pl9) Then
                Pls1.Add(pl9)
            End If
            Mat_Bang_Dam.ListExtensions.Add(heightCurves2, Pls1)
            Dim cvMax = Pls1.OrderBy(Function(x) -Mat_Bang_Dam.Curves.Length(x)).FirstOrDefault

            If cvMax Is Nothing Then Continue For
            Dim cvUp = cvListNew.Where(Function(x) Mat_Bang_Dam.Curves.MidPoint(x).Y > Mat_Bang_Dam.Curves.MidPoint(cvMax).Y).
                                OrderBy(Function(x) Mat_Bang_Dam.Coords.Dist2d(Mat_Bang_Dam.Curves.MidPoint(x), Mat_Bang_Dam.Curves.MidPoint(cvMax))).
                                FirstOrDefault
            Dim cvDown = cvListNew.Where(Function(x) Mat_Bang_Dam.Curves.MidPoint(x).Y < Mat_Bang_Dam.Curves.MidPoint(cvMax).Y).
                                OrderBy(Function(x) Mat_Bang_Dam.Coords.Dist2d(Mat_Bang_Dam.Curves.MidPoint(x), Mat_Bang_Dam.Curves.MidPoint(cvMax))).
                                FirstOrDefault

            Dim ThepCatDam As New SteelSegment With {.Elevation = cvMax.MidPoint.Y,
                                                   .CVS = New List(Of Curve),
                                                   .CVMax = cvMax,
                                                   .CBTUp = cvUp,
                                                   .CBTDown = cvDown,
                                                   .SteelInfor = New Mat_Bang_Dam.SteelInfor With {
                                                        .CauKien = CPTenCK(), .SL1 = CStr(CPSL1()),
                                                        .SLA = CStr(CPSLCK() * CPSL1()), .DK = CStr(CPDK()), .SH = CPSH()}}
            For Each lnx In Pls1
                If Not ThepCatDam.CVS.Any(Function(x) InsertSteelsAuto.Eq(x, lnx, c)) Then
                    ThepCatDam.CVS.Add(lnx.Clone)
                End If
            Next

            Try

                ThepCatDam.Curve = TryCast(ThepCatDam.CVS.RemoveArcs(0.1).TryCombine(False, Tolerance).OfType(Of Curve).
                    OrderBy(Function(x) Mat_Bang_Dam.Curves.Length(x)).LastOrDefault, Curve)

            Catch ex As Autodesk.AutoCAD.Runtime.Exception

            End Try
            '=The Winner==========================================
            If ThepCatDam.Curve Is Nothing Then ThepCatDam.Curve = cvMax
            ThepCatDam.CurveFull = ThepCatDam.Curve.Clone
            '========================================================================

            ThepCatDam.Curve = ThepCatDam.CurveFull.Flatten

            '=============================================
            Dim pex = ThepCatDam.Curve.Coordinates

            If pex.Count > 2 Then
                Dim pex_new = pex.RemoveStraight(0.1).RemoveDuplicate(c)

                If pex_new.Count < pex.Count Then Mat_Bang_Dam.Coords.Set(ThepCatDam.Curve, pex_new, Nothing)
            End If


            '=============================================================
            If sxBasic.VbLanguageExts.IsNN(cvUp) AndAlso sxBasic.VbLanguageExts.IsNN(cvDown) Then
                ThepCatDam.IsUp = cvMax.MidPoint.Y > 0.5 * (cvUp.StartPoint.Y + cvDown.StartPoint.Y)
            End If

            FindMatchSteel(ThepCatDam.SteelInfor, ThepCatDam.Curve)
            Dim sinfot = SteelInfors.FirstOrDefault(Function(x) AnalyzerSteels.MinDist(x.Curve.MidPoint, ThepCatDam.Curve, False) < 1)
            If sxBasic.VbLanguageExts.IsNN(sinfot) AndAlso CDbl(sinfot.DK) > 1 Then
                sinfot.SaveTo(ThepCatDam.Curve)
            Else
                ThepCatDam.SteelInfor.SaveTo(ThepCatDam.Curve)
            End If
            ThepCatDam.Curve.ColorIndex = 256
            ThepCatDam.Curve.SetLayer(LA_TC())
            ThepCatDams.Add(ThepCatDam)

        Next
        Return ThepCatDams
    End Function
    ''' <summary>
    ''' Returns the form's TenCK text, or "CK1" when that text is blank.
    ''' </summary>
    Public Function CPTenCK() As String
        Dim t = Tao_Thep.MyCommands._TaoThepWPF.TenCK.Text
        Return If(String.IsNullOrWhiteSpace(t), "CK1", t)
    End Function
    Public Function CPSLCK() As Double
        ' Returns at least 1, and 1 when there is no form. For example, "0" gives 1 and "3" gives
        ' 3.
        Return Math.Max(1, If(sxBasic.VbLanguageExts.IsNN(Tao_Thep.MyCommands._TaoThepWPF), Tao_Thep.MyCommands._TaoThepWPF.SoluongCK.Text.CDouble(1), 1))
    End Function
    Public Function CPSL1() As Double
        ' The SL1 text is parsed by ChenThepWPF.XuLyGiaTri.
        Return ChenThepWPF.XuLyGiaTri(Tao_Thep.MyCommands._TaoThepWPF.SL1.Text)
    End Function
    Public Function CPDK() As Double
        ' Returns at least 6, and 6 when there is no form. For example, "5" gives 6 and "12" gives
        ' 12.
        Return Math.Max(6, If(sxBasic.VbLanguageExts.IsNN(Tao_Thep.MyCommands._TaoThepWPF), Tao_Thep.MyCommands._TaoThepWPF.DK.Text.CDouble(6), 6))
    End Function
    Public Function CPSH() As String
        ' Returns the form's SH text, or "1" when that text is blank.
        Dim t = Tao_Thep.MyCommands._TaoThepWPF.SH.Text
        Return If(String.IsNullOrWhiteSpace(t), "1", t)
    End Function
End Class
End Namespace

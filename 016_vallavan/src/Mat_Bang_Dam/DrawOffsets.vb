' Turns selected line entities in the active AutoCAD drawing into named grid axes or into
' beam-plan dimensions. Both command entry points select lines, lock the document, call
' InitContents and stop unless the SDIM25 dimension style is found. The grid path moves the
' selected curves to the grid layer and tags each one with a name that depends on its direction.
' The beam path works on clones, keeps only the pieces joined at both ends, and draws a rotated
' dimension with beam text along each. Originals and clones sit in index-aligned lists, so a
' result found on a clone can be written back to its drawing object.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms

Namespace Mat_Bang_Dam
    Module DrawOffsets
        ''' <summary>
        ''' Module-level, so these lists keep their contents between command calls.
        ''' </summary>
        Public PLS As New List(Of Curve)
        Public PLSOffset As New List(Of Curve)
        Sub ConvertTimTruc(ed As Editor)
            Dim docMng = Curs.Document
            Dim ss = EDs.Select(ed, 0, "*LINE")
            ' Only entities whose type name ends in LINE can be picked. An empty selection ends
            ' the command before the document is locked.
            If ss.Count = 0 Then
                Exit Sub
            End If
            Using dLock As DocumentLock = docMng.LockDocument
                Try
                    InitContents()
                    Dim db = Curs.Database
                    ' This lookup is a gate: without SDIM25, nothing in the drawing is changed.
                    Dim idDim = Search(db, "SDIM25", TBType.DimStyle)
                    If idDim = ObjectId.Null Then
                        MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")
                        Exit Sub
                    End If
                    ConvertLuoiTruc(ss)
                Catch
                End Try
            End Using
        End Sub
        Sub VeMatbangDam(cl As BeamInfor)
            Dim docMng = Curs.Document
            Dim ed = docMng.Editor
            Dim ss = EDs.Select(ed, 0, "*LINE")
            If ss.Count = 0 Then
                Exit Sub
            End If
            Using dLock As DocumentLock = docMng.LockDocument

                Try
                    InitContents()
                    Dim db = Curs.Database
                    Dim idDim = Search(db, "SDIM25", TBType.DimStyle)
                    If idDim = ObjectId.Null Then
                        MessageBox.Show("Không tìm được Dimstyle trong thư viện. Vui lòng kiểm tra lại!")
                        Exit Sub
                    End If

                    ' VeTimDam moves the originals to the grid layer and tags them in its own
                    ' committed transaction. The curves it returns are built from clones and are
                    ' used here only for their geometry.
                    Dim cvs = VeTimDam(ss)
                    Dim ids As ObjectIdCollection = New ObjectIdCollection
                    Using tr = Curs.Start(Nothing)
                        Dim BlockTable As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        For Each cv In cvs
                            ' Pieces shorter than 10 drawing units get no dimension.
                            If cv.Length < 10 Then Continue For
                            Dim ang = cv.StartPoint.GetAngleTo(cv.EndPoint)
                            ' A piece counts as horizontal when its angle is within 45° of 0 or π.
                            ' For example, 0.1π and 1.1π are horizontal, while 0.5π is not.
                            Dim kt_ngang As Boolean = (ang > 1.75 * Math.PI) OrElse
                                (ang < 0.25 * Math.PI) OrElse
                                Maths.Inside(ang, 0.75 * Math.PI, 1.25 * Math.PI)
                            Dim pu = cv.StartPoint.GetUpperLeft(cv.EndPoint)
                            Dim pr = cv.StartPoint.GetLowerRight(cv.EndPoint)
                            ' The dimension measures between the upper-left and lower-right
                            ' endpoints, and its line passes through their midpoint. GetTXT picks
                            ' the beam text for the direction.
                            Dim dimen = New RotatedDimension(ang, pu, pr, pu.MidPointTo(pr, 0.5), cl.GetTXT(kt_ngang), idDim)
                            SetLayer(dimen, LA_DIM)
                            ' Horizontal pieces take the CLX settings and all other pieces take
                            ' CLY.
                            If kt_ngang Then
                                cl.CLX.SaveTo(dimen)
                            Else
                                cl.CLY.SaveTo(dimen)
                            End If

                            Dim TEXT_HEIGHT = 0.0
                            ' The text height typed in the form is divided by the dimension scale.
                            ' For example, a height of 250 at Dimscale 50 gives Dimtxt 5. A blank
                            ' or non-positive entry leaves the style's own height.
                            If ToDouble(MyCommands.taodamwpf.tbChieuCao.Text) > 0.001 Then TEXT_HEIGHT = ToDouble(MyCommands.taodamwpf.tbChieuCao.Text)
                            If TEXT_HEIGHT > 0.001 Then
                                dimen.Dimtxt = TEXT_HEIGHT
                                If dimen.Dimscale > 0.001 Then
                                    TEXT_HEIGHT /= dimen.Dimscale
                                    dimen.Dimtxt = TEXT_HEIGHT
                                End If
                            End If
                            ids.Add(dimen.ToDatabase(tr, BlockTable))
                        Next
                        tr.Commit()
                    End Using
                    ' This runs after the commit, so every collected id already belongs to a saved
                    ' object.
                    MCRApply.MCR_apply(ids, False)
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            End Using
        End Sub

        Public Function IsUpperLeft(p1 As Point3d, cv As Curve) As Boolean
            ' Both corners are built from p1 and its closest point on the extended curve. The
            ' result is true when the upper-left corner is nearer to p1 than the lower-right one.
            Return p1.Dist2d(p1.GetUpperLeft(p1.GetClosestPointTo(cv, True))) < p1.Dist2d(p1.GetLowerRight(p1.GetClosestPointTo(cv, True)))
        End Function

        ''' <summary>
        ''' Vẽ lưới trục, lưới theo Dim
        ''' </summary>
        Sub ConvertLuoiTruc(ids As List(Of ObjectId))
            Dim lcg As List(Of Curve) = New List(Of Curve)()
            Dim docMng As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = docMng.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim BlockTable = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim lg As List(Of Curve) = New List(Of Curve)()

                For Each id In ids
                    Dim cv As Curve = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                    If cv Is Nothing Then
                        Continue For
                    End If
                    ' The clone and the original are added at the same time, so lg.IndexOf on a
                    ' clone gives the position of its original in lcg.
                    lg.Add(TryCast(cv.Clone, Curve))
                    lcg.Add(cv)
                    SetLayer(cv, LA_TRUC)
                    AddXdata(cv, "MIVELIA.MBD.GRI", "MIVELIA.MBD.GRI")
                Next
                    Dim lsx = lg.
                        Where(Function(x) Tao_Thep.DBObjectCollectionExtensions.Width(x) < 0.05 * x.Length).
                        OrderBy(Function(x) x.StartPoint.X).ToList
                    ' Near-horizontal curves are sorted from top to bottom because the sort key is
                    ' the negated start Y.
                    Dim lsy = lg.
                        Where(Function(x) Tao_Thep.DBObjectCollectionExtensions.Height(x) < 0.05 * x.Length).
                        OrderBy(Function(x) -x.StartPoint.Y).ToList
                    ' Whatever is neither near-vertical nor near-horizontal counts as slanted.
                    Dim lsz = lg.Except(lsx).Except(lsy).ToList

                    ' Each name goes on the grid curve whose copy it was given to.
                    For Each c In lsx
                        ' With 3 vertical, 2 horizontal and 1 slanted curve, the vertical ones get
                        ' ToABCD(0 to 2), the horizontal ones get "1" and "2", and the slanted one
                        ' gets ToABCD(5), continuing after both groups.
                        AddXdata(lcg(lg.IndexOf(c)), "vallaVan.MBKC.Grid",
                                 ToABCD(lsx.IndexOf(c), True), 0, c.StartPoint)
                    Next
                    For Each c In lsy
                        AddXdata(lcg(lg.IndexOf(c)), "vallaVan.MBKC.Grid",
                                 (lsy.IndexOf(c) + 1).ToString, 0, c.StartPoint)
                    Next
                    For Each c In lsz
                        AddXdata(lcg(lg.IndexOf(c)), "vallaVan.MBKC.Grid",
                                 ToABCD(lsz.IndexOf(c) + lsx.Count + lsy.Count, True), 0, c.StartPoint)
                    Next

                tr.Commit()
            End Using
        End Sub
        Function VeTimDam(ids As List(Of ObjectId)) As List(Of Curve)
            Dim lcg As List(Of Curve) = New List(Of Curve)()
            Dim docMng As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = docMng.Database
            Using tr As Transaction = db.TransactionManager.StartTransaction
                Dim BlockTable = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim lg As List(Of Curve) = New List(Of Curve)()

                For Each id In ids
                    Dim cv As Curve = TryCast(tr.GetObject(id, OpenMode.ForWrite), Curve)
                    If cv Is Nothing Then
                        Continue For
                    End If
                    lg.Add(TryCast(cv.Clone, Curve))
                    SetLayer(cv, LA_TRUC)
                    AddXdata(cv, "MIVELIA.MBD.GRI", "MIVELIA.MBD.GRI")
                Next

                ' Only the clones are handed on, so the breaking never changes the selected
                ' entities.
                lcg = VeTimDam(lg)

                tr.Commit()
            End Using

            Return lcg
        End Function

        Function TraceOutsideBoundary(dbs As DBObjectCollection) As Curve
            Try
                ' When several regions form, the largest one by area is taken as the outer
                ' boundary.
                Dim _regions As List(Of Region) = Region.CreateFromCurves(dbs).ToList.ToList(Of Region)
                Dim result As Curve = Nothing
                If _regions.Count > 0 Then
                    _regions = _regions.OrderBy(Function(x) x.Area).ToList
                    Dim oreg = _regions.LastOrDefault
                    ' The region's edges are joined back into one curve with a 0.01 tolerance.
                    Dim cvs = oreg.Explode.TryCombine(False, 0.01)
                    result = TryCast(cvs(0), Curve)
                    If cvs.Count > 0 AndAlso result IsNot Nothing Then
                        Return result
                    End If
                End If
            Catch ex As Exception
                ' Any exception in the region path leads here. The input curves are joined
                ' directly, and the largest closed polyline by area is returned.
                Dim dicout = dbs.TryCombine(False, 0.01).ToList.ToList(Of Polyline).OrderBy(Function(x) x.Area)
                Return dicout.LastOrDefault
            End Try
            Return Nothing
        End Function

        Function VeTimDam(mcvs As List(Of Curve)) As List(Of Curve)
            Dim lcg As List(Of Curve) = New List(Of Curve)()
            ' The selected curves are split with a tolerance of 0.001 into the pieces that are
            ' tested below.
            Dim dbs = mcvs.BreakInSets(0.001)

            EDs.Princ("VeTimDam: dbs=" & dbs.Count & " / mcvs=" & mcvs.Count.ToString, "")
            For Each cv In dbs
                ' Each count includes the piece itself, so "> 1" means some other piece touches
                ' that end within 0.1. A piece with a free end, such as a grid line that runs past
                ' the last crossing, is dropped.
                If dbs.Where(Function(x) Maths.Eq(Coords.Dist2d(x.StartPoint, cv.StartPoint), 0, 0.1) OrElse
                                Maths.Eq(Coords.Dist2d(x.EndPoint, cv.StartPoint), 0, 0.1)).Count > 1 AndAlso
                    dbs.Where(Function(x) Maths.Eq(Coords.Dist2d(x.StartPoint, cv.EndPoint), 0, 0.1) OrElse
                                Maths.Eq(Coords.Dist2d(x.EndPoint, cv.EndPoint), 0, 0.1)).Count > 1 Then
                    ' Kept pieces get color index 30 so they stand apart from the grid lines.
                    cv.ColorIndex = 30
                    lcg.Add(cv)
                End If
            Next

            Return lcg
        End Function

    End Module
End Namespace

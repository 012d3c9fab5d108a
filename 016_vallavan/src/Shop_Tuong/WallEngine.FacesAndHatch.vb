' Turns wall centerlines into drawing geometry: it offsets a justified wall line onto its centre,
' draws trimmed face offsets, builds hatch fills between the two wall rims, and maps a marked
' entity back to its centerline. Face drawing runs VeOffsetCat, then optional miter trims, then
' CatNgoaiThan splitting against closed-wall bodies, then the XaTimGoc distance filter, then
' GanVaoBanVe. Fills go through BuildFill, which hands closed centerlines to BuildFillKin and
' otherwise uses BuildOutlinePolyline, which TaoOutlineMatMiter also calls after gathering partner
' miters. Each fill draws a temporary boundary that is erased once the non-associative hatch has
' been evaluated. Kept face pieces and hatches carry marker XData with the parent handle, which
' ResolveCenterlineId reads back.
Imports Acadapp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.MathUtils

Imports vallavan.ACAD_Tool

Namespace Shop_Tuong
    Partial Public Module WallEngine

        ' ================== MARKER TAO CHO BAN VE (lien quan) ==================

        ' ================== OFFSET WALL RA MEP ==================

        Public Function OffsetToCenter(pl As Polyline, width As Double,
                               justification As String) As Polyline
            ' Any justification other than the two edge values means the line already is the
            ' centre, so the input object itself is returned. The caller then gets either pl or a
            ' new, unappended polyline and must tell the two apart before disposing.
            If justification <> "TraiMep" AndAlso justification <> "PhaiMep" Then
                Return pl
            End If

            Dim half As Double = width / 2
            ' Example: width 200 with "TraiMep" gives -100 and "PhaiMep" gives +100, before the
            ' sign factor from DauOffsetTrai is applied.
            Dim dist As Double = If(justification = "TraiMep", -half, half)
            dist *= DauOffsetTrai(pl)

            Dim col As DBObjectCollection = pl.GetOffsetCurves(dist)
            Dim res As Polyline = FirstPolyline(col)
            ' With no polyline in the offset result, every offset object is disposed and the
            ' unshifted input is returned as the fallback.
            If res Is Nothing Then
                DisposeCollection(col)
                Return pl
            End If
            ' Only the chosen polyline survives; any extra offset curves are disposed here because
            ' FirstPolyline does not release them.
            For Each obj As DBObject In col
                If Not Object.ReferenceEquals(obj, res) Then obj.Dispose()
            Next
            Return res
        End Function


        ' ======================================================================
        ' BUILD MAT / HATCH (sinh voi mat tuong)
        ' ======================================================================

        ''' <summary>
        ''' Lay offset cua 1 tuong, chop dau theo miter, cat bo phan nam trong
        ''' than tuong khep, roi ghi vao ban ve.
        ''' </summary>
        Private Sub VeOffsetCat(ms As BlockTableRecord, tr As Transaction,
                               src As Polyline, dist As Double,
                               bodies As List(Of Point3d()),
                               layerId As ObjectId, marker As String,
                               appName As String, parentHandle As String,
                               Optional centerGoc As Polyline = Nothing,
                               Optional mitDau As MiterDauInfo = Nothing,
                               Optional mitCuoi As MiterDauInfo = Nothing)
            Dim offs As DBObjectCollection
            ' If AutoCAD cannot offset the source at this distance, nothing is drawn for this
            ' face.
            Try
                offs = src.GetOffsetCurves(dist)
            Catch
                Return
            End Try

            ' The distance threshold is the offset distance plus a 5-unit margin. Example: dist =
            ' -100 gives 105, so a piece counts as far from the original centerline only when all
            ' three samples are more than 105 away.
            Dim nguong As Double = Math.Abs(dist) + 5.0
            For Each obj As DBObject In offs
                Dim cv As Curve = TryCast(obj, Curve)
                ' Non-curve offset results are released at once, so every object in offs is either
                ' disposed or handed on.
                If cv Is Nothing Then obj.Dispose() : Continue For

                ' Chop cuoi duong offset theo giao canh live.
                Dim plLive As Polyline = TryCast(cv, Polyline)
                ' Only polyline offsets get miter trims. A positive dist is trimmed with the Plus
                ' intersection data and a negative dist with the Minus data, so a zero dist is
                ' never trimmed. True trims the start and False trims the end.
                If plLive IsNot Nothing Then
                    If mitDau IsNot Nothing Then
                        If dist > 0 AndAlso mitDau.CoPlus Then
                            TrimDauMiter(plLive, True, mitDau.GiaoPlus)
                        End If
                        If dist < 0 AndAlso mitDau.CoMinus Then
                            TrimDauMiter(plLive, True, mitDau.GiaoMinus)
                        End If
                    End If
                    If mitCuoi IsNot Nothing Then
                        If dist > 0 AndAlso mitCuoi.CoPlus Then
                            TrimDauMiter(plLive, False, mitCuoi.GiaoPlus)
                        End If
                        If dist < 0 AndAlso mitCuoi.CoMinus Then
                            TrimDauMiter(plLive, False, mitCuoi.GiaoMinus)
                        End If
                    End If
                End If

                ' With no closed-wall bodies the whole offset is one piece. It is dropped only
                ' when it strays from the original centerline and ChuaChopMiter does not flag it.
                If bodies.Count = 0 Then
                    ' Khong co tuong khep -> giu nguyen offset
                    If centerGoc IsNot Nothing AndAlso XaTimGoc(cv, centerGoc, nguong) _
                       AndAlso Not ChuaChopMiter(cv, mitDau, mitCuoi) Then
                        cv.Dispose()
                        Continue For
                    End If
                    GanVaoBanVe(ms, tr, cv, layerId, marker, appName, parentHandle)
                Else
                    ' Giu: phan offset nam ngoai than tuong khep
                    For Each piece As Curve In CatNgoaiThan(cv, bodies)
                        ' Each piece returned by CatNgoaiThan is owned here, so it must be either
                        ' disposed or appended. The same far-from-centre filter as the no-body
                        ' branch is applied per piece.
                        If centerGoc IsNot Nothing AndAlso XaTimGoc(piece, centerGoc, nguong) _
                           AndAlso Not ChuaChopMiter(piece, mitDau, mitCuoi) Then
                            piece.Dispose()
                        Else
                            GanVaoBanVe(ms, tr, piece, layerId, marker, appName, parentHandle)
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Kiem tra xem doan offset co xa Centerline Goc hay khong
        ''' (so 3 diem mau: dau, giua, cuoi).
        ''' </summary>
        Private Function XaTimGoc(cv As Curve, centerGoc As Polyline,
                                  nguong As Double) As Boolean
            Try
                ' Samples are taken by arc length at the start, middle and end. A single sample
                ' within nguong is enough to call the curve near.
                Dim runMax As Double = cv.GetDistanceAtParameter(cv.EndParam)
                Dim mauLay = {0.0, runMax / 2.0, runMax}
                For Each s In mauLay
                    Dim diemMau As Point3d = cv.GetPointAtDist(Math.Max(0, Math.Min(runMax, s)))
                    Dim diemCenter As Point3d = centerGoc.GetClosestPointTo(diemMau, False)
                    ' The centerline is not extended, so a sample beyond the centerline's ends is
                    ' measured to its nearest endpoint.
                    If diemCenter.DistanceTo(diemMau) <= nguong Then Return False
                Next
                Return True
            Catch
                ' A geometry failure counts as "not far", which keeps the curve rather than
                ' dropping it.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Puts the entity on the given layer, adds it to model space and registers it with the
        ''' transaction. The marker XData with the parent handle is attached after the entity is in
        ''' the database.
        ''' </summary>
        Private Sub GanVaoBanVe(ms As BlockTableRecord, tr As Transaction,
                               ent As Entity, layerId As ObjectId,
                               marker As String, appName As String, parentHandle As String)
            ent.LayerId = layerId
            ms.AppendEntity(ent)
            tr.AddNewlyCreatedDBObject(ent, True)
            ent.XData = MakeMarkerXData(appName, marker, parentHandle, "")
        End Sub

        ''' <summary>
        ''' Phan giai 1 doan offset thanh cac piece nam ngoai than tuong khep.
        ''' GetSplitCurves xu ly dung ca Arc va duong cat lech (khong chi rect).
        ''' </summary>
        Friend Function CatNgoaiThan(ent As Curve, bodies As List(Of Point3d())) As List(Of Curve)
            ' Takes ownership of ent. On every path it is either disposed or returned, as itself
            ' or as split pieces, in the output list.
            Dim outList As New List(Of Curve)

            ' Thu thap toan bo giao diem duong thang voi cac than tuong
            Dim splitPts As New Point3dCollection
            ' Each body quad is turned into a temporary polyline only for intersection and
            ' disposed in Finally. An intersection failure with one body is ignored and the other
            ' bodies still contribute points.
            For Each quad As Point3d() In bodies
                Dim body As Polyline = RectToPolyline(quad)
                Try
                    ent.IntersectWith(body, Intersect.OnBothOperands,
                                      splitPts, IntPtr.Zero, IntPtr.Zero)
                Catch
                Finally
                    body.Dispose()
                End Try
            Next

            Dim totalLen As Double = ent.GetDistanceAtParameter(ent.EndParam)
            ' A curve shorter than 0.01 is discarded and an empty list returned.
            If totalLen < 0.01 Then
                ent.Dispose()
                Return outList
            End If

            ' Chi chia tach tai giao diem that, bo giao diem trung va o 2 dau
            Dim splitPtsFiltered As New Point3dCollection
            If splitPts.Count > 0 Then
                Dim dists As New List(Of Double)
                ' Each intersection point is converted to an arc-length position along ent through
                ' its closest foot point. Points whose parameter cannot be found are skipped.
                For Each ptObj As Object In splitPts
                    Dim pt As Point3d = CType(ptObj, Point3d)
                    Try
                        Dim foot As Point3d = ent.GetClosestPointTo(pt, False)
                        dists.Add(ent.GetDistanceAtParameter(ent.GetParameterAtPoint(foot)))
                    Catch
                    End Try
                Next
                dists.Sort()

                ' The first accepted split must lie more than 0.01 from the start, and later ones
                ' more than 0.01 past the previous one. Example: totalLen 1000 and positions
                ' {0.005, 300, 300.004, 700} give splits at 300 and 700 only.
                Dim lastAccepted As Double = -1.0
                For Each d As Double In dists
                    If d > 0.01 AndAlso d < totalLen - 0.01 _
                       AndAlso d - lastAccepted > 0.01 Then
                        splitPtsFiltered.Add(ent.GetPointAtDist(d))
                        lastAccepted = d
                    End If
                Next
            End If

            ' Khong co giao diem that -> kiem tra diem giua
            If splitPtsFiltered.Count = 0 Then
                ' With no interior crossing the curve lies wholly inside or wholly outside the
                ' bodies, so its midpoint decides the whole curve.
                Dim midPt As Point3d = ent.GetPointAtDist(totalLen / 2.0)
                If InsideBodies(midPt, bodies) Then
                    ent.Dispose()
                Else
                    outList.Add(ent)
                End If
                Return outList
            End If

            ' GetSplitCurves xu ly dung ca Arc va duong cat lech
            Dim splitResult As DBObjectCollection
            Try
                splitResult = ent.GetSplitCurves(splitPtsFiltered)
            Catch
                ' If splitting fails, the unsplit curve is kept whole rather than lost.
                outList.Add(ent)
                Return outList
            End Try
            ent.Dispose()

            ' Chi giu cac doan co chieu dai va nam ngoai than tuong
            For Each obj As DBObject In splitResult
                Dim piece As Curve = TryCast(obj, Curve)
                If piece Is Nothing Then obj.Dispose() : Continue For

                ' Split pieces are judged the same way as an unsplit curve: pieces shorter than
                ' 0.01 are dropped, and so is any piece whose arc-length midpoint falls inside a
                ' body.
                Dim dist As Double = piece.GetDistanceAtParameter(piece.EndParam)
                If dist < 0.01 Then piece.Dispose() : Continue For

                Dim midPt As Point3d = piece.GetPointAtDist(dist / 2.0)
                If InsideBodies(midPt, bodies) Then
                    piece.Dispose()
                    Continue For
                End If

                outList.Add(piece)
            Next

            Return outList
        End Function

        Private Function BuildFill(ms As BlockTableRecord, tr As Transaction,
                                  center As Polyline, width As Double,
                                  layerId As ObjectId, appName As String,
                                  parentHandle As String, pattern As String,
                                  scale As Double,
                                  Optional mitDau As MiterDauInfo = Nothing,
                                  Optional mitCuoi As MiterDauInfo = Nothing) As Boolean
            ' A closed centerline has no ends to join, so it is filled between its two offset
            ' rings instead of through a single outline.
            If center.Closed Then
                Return BuildFillKin(ms, tr, center, width, layerId, appName,
                                     parentHandle, pattern, scale)
            End If

            ' Returns False without touching the drawing when the outline cannot be built (for
            ' example, if an offset side yields no polyline).
            Dim outline As Polyline = BuildOutlinePolyline(center, width, mitDau, mitCuoi)
            If outline Is Nothing Then Return False

            outline.LayerId = layerId
            Dim pid As ObjectId = ms.AppendEntity(outline)
            tr.AddNewlyCreatedDBObject(outline, True)

            Dim hat As New Hatch()
            hat.LayerId = layerId
            ms.AppendEntity(hat)
            tr.AddNewlyCreatedDBObject(hat, True)
            ' A non-positive scale leaves the hatch's default pattern scale. An unknown pattern
            ' name falls back to SOLID.
            If scale > 0 Then hat.PatternScale = scale
            Try
                hat.SetHatchPattern(HatchPatternType.PreDefined, pattern)
            Catch
                hat.SetHatchPattern(HatchPatternType.PreDefined, "SOLID")
            End Try
            ' The hatch is non-associative, so it keeps its own boundary geometry and the outline
            ' can be erased after EvaluateHatch without emptying the fill.
            hat.Associative = False
            Dim hatIds As New ObjectIdCollection From {pid}
            hat.AppendLoop(HatchLoopTypes.Outermost, hatIds)
            hat.EvaluateHatch(True)
            hat.XData = MakeMarkerXData(appName, MARK_HATCH, parentHandle, "")

            ' The temporary outline is reopened for write and erased, so only the hatch remains in
            ' the drawing.
            Dim outlineEnt As Entity = CType(tr.GetObject(pid, OpenMode.ForWrite), Entity)
            outlineEnt.Erase()
            Return True
        End Function

        ''' <summary>
        ''' Truong hop con khep: 2 offset la 2 chu vi ro rang,
        ''' gan Default loop cho ca 2 => ACAD tu suy luy mask.
        ''' </summary>
        Private Function BuildFillKin(ms As BlockTableRecord, tr As Transaction,
                                     center As Polyline, width As Double,
                                     layerId As ObjectId, appName As String,
                                     parentHandle As String, pattern As String,
                                     scale As Double) As Boolean
            Dim half As Double = width / 2
            Dim plPlus As Polyline = Nothing
            Dim plMinus As Polyline = Nothing

            ' Offsets both sides by ±half. With width 0, -half equals half, so plMinus is never
            ' set and the function returns False.
            For Each d As Double In {half, -half}
                Dim col As DBObjectCollection = Nothing
                Try
                    col = center.GetOffsetCurves(d)
                    For Each obj As DBObject In col
                        Dim pl As Polyline = TryCast(obj, Polyline)
                        ' The first polyline of the +half offset goes to plPlus and the first of
                        ' the -half offset to plMinus; any more are disposed.
                        If pl IsNot Nothing AndAlso d = half AndAlso plPlus Is Nothing Then
                            plPlus = pl
                        ElseIf pl IsNot Nothing AndAlso d <> half AndAlso plMinus Is Nothing Then
                            plMinus = pl
                        Else
                            obj.Dispose()
                        End If
                    Next
                Catch
                    ' On an offset failure the collection from that side is disposed and the other
                    ' side is still tried. A missing side is caught by the check below.
                    If col IsNot Nothing Then DisposeCollection(col)
                End Try
            Next

            ' Both rings are needed for a band fill. A single ring found on its own is disposed
            ' rather than appended.
            If plPlus Is Nothing OrElse plMinus Is Nothing Then
                If plPlus IsNot Nothing Then plPlus.Dispose()
                If plMinus IsNot Nothing Then plMinus.Dispose()
                Return False
            End If

            plPlus.LayerId = layerId
            plMinus.LayerId = layerId
            Dim idA As ObjectId = ms.AppendEntity(plPlus)
            tr.AddNewlyCreatedDBObject(plPlus, True)
            Dim idB As ObjectId = ms.AppendEntity(plMinus)
            tr.AddNewlyCreatedDBObject(plMinus, True)

            Dim hat As New Hatch()
            hat.LayerId = layerId
            ms.AppendEntity(hat)
            tr.AddNewlyCreatedDBObject(hat, True)
            If scale > 0 Then hat.PatternScale = scale
            Try
                hat.SetHatchPattern(HatchPatternType.PreDefined, pattern)
            Catch
                hat.SetHatchPattern(HatchPatternType.PreDefined, "SOLID")
            End Try
            hat.Associative = False
            Dim idsA As New ObjectIdCollection From {idA}
            ' Each ring is its own Default loop, so one outer boundary and one nested boundary
            ' make the hatch cover only the band between them.
            hat.AppendLoop(HatchLoopTypes.Default, idsA)
            Dim idsB As New ObjectIdCollection From {idB}
            hat.AppendLoop(HatchLoopTypes.Default, idsB)
            hat.EvaluateHatch(True)
            hat.XData = MakeMarkerXData(appName, MARK_HATCH, parentHandle, "")

            ' Both temporary rings are erased once the hatch is evaluated. The non-associative
            ' hatch keeps the band it computed.
            CType(tr.GetObject(idA, OpenMode.ForWrite), Entity).Erase()
            CType(tr.GetObject(idB, OpenMode.ForWrite), Entity).Erase()
            Return True
        End Function

        Private Function BuildOutlinePolyline(center As Polyline, width As Double,
                                              Optional mitDau As MiterDauInfo = Nothing,
                                              Optional mitCuoi As MiterDauInfo = Nothing) As Polyline
            ' Needs an open centerline. Exceptions from GetOffsetCurves are not caught here and
            ' reach the caller.
            If center.Closed Then Return Nothing
            Dim half As Double = width / 2

            Dim colPlus As DBObjectCollection =
                center.GetOffsetCurves(half)
            Dim colMinus As DBObjectCollection =
                center.GetOffsetCurves(-half)
            Try
                Dim plPlus As Polyline = FirstPolyline(colPlus)
                Dim plMinus As Polyline = FirstPolyline(colMinus)
                ' FirstPolyline returns members of colPlus and colMinus. The Finally disposes them
                ' after their vertices are copied, so the returned outline is independent of both.
                If plPlus Is Nothing OrElse plMinus Is Nothing Then Return Nothing

                ' Chop 1 rim tai giao diem miter: 4 dau -> 4 lan goi.
                If mitDau IsNot Nothing Then
                    If mitDau.CoPlus Then TrimDauMiter(plPlus, True, mitDau.GiaoPlus)      ' Dau rim(+)
                    If mitDau.CoMinus Then TrimDauMiter(plMinus, True, mitDau.GiaoMinus)    ' Dau rim(-)
                End If
                If mitCuoi IsNot Nothing Then
                    If mitCuoi.CoPlus Then TrimDauMiter(plPlus, False, mitCuoi.GiaoPlus)   ' Cuoi rim(+)
                    If mitCuoi.CoMinus Then TrimDauMiter(plMinus, False, mitCuoi.GiaoMinus) ' Cuoi rim(-)
                End If

                ' The outline walks the + rim forward, then the - rim backward, and Closed joins
                ' the - rim's start back to the + rim's start. Example: a straight 1000-long
                ' center with width 200 gives 4 vertices, a 1000 by 200 rectangle.
                Dim outline As New Polyline()
                Dim vi As Integer = 0

                For vidx As Integer = 0 To plPlus.NumberOfVertices - 1
                    ' The last + vertex gets bulge 0, so the crossing to the - rim's end is a
                    ' straight segment.
                    outline.AddVertexAt(vi,
                                        plPlus.GetPoint2dAt(vidx),
                                        If(vidx < plPlus.NumberOfVertices - 1, plPlus.GetBulgeAt(vidx), 0.0),
                                        0.0, 0.0)
                    vi += 1
                Next

                For vidx As Integer = plMinus.NumberOfVertices - 1 To 0 Step -1
                    ' Walking the - rim backward reverses each arc. The bulge of segment
                    ' vidx-1→vidx is negated and stored on vidx, and vertex 0 gets 0 for the
                    ' straight closing edge.
                    outline.AddVertexAt(vi,
                                        plMinus.GetPoint2dAt(vidx),
                                        If(vidx > 0, -plMinus.GetBulgeAt(vidx - 1), 0.0),
                                        0.0, 0.0)
                    vi += 1
                Next

                outline.Closed = True
                Return outline
            Finally
                DisposeCollection(colPlus)
                DisposeCollection(colMinus)
            End Try
        End Function

        Friend Function TaoOutlineMatMiter(db As Database, tr As Transaction,
                                              center As Polyline, data As WallData,
                                              myHandle As String) As Polyline
            ' Returns Nothing for a closed, missing or zero-width wall, or for one without data.
            ' Any later exception also yields Nothing rather than propagating.
            If center Is Nothing OrElse center.Closed OrElse data Is Nothing OrElse data.Width <= 0 Then
                Return Nothing
            End If
            Try
                Dim partners As List(Of PartnerInfo) = DocPartners(db, tr, data,
                                                                      myHandle, center)
                ' Extensions are applied to a clone, so the centerline passed in is never changed.
                ' The clone is disposed in Finally after the outline is copied from it.
                Dim work As Polyline = CType(center.Clone(), Polyline)
                Dim mitDauLocal As New MiterDauInfo()
                Dim mitCuoiLocal As New MiterDauInfo()
                Try
                    ' With no partners the miter records stay freshly constructed and the outline
                    ' is built from the unchanged clone.
                    If partners.Count > 0 Then
                        Dim keoDau As Boolean = False, keoCuoi As Boolean = False
                        Dim giaoCuoi As Double = 0
                        Dim keoBoSung As Double = KeoDaiQuaGiao(work, partners, data.Width,
                                                                False, keoDau, keoCuoi, giaoCuoi)
                        Dim halfMat As Double = data.Width / 2
                        ' The miter intersections are gathered on the original center for both
                        ' ends and both rims (+halfMat and -halfMat). The ends of the clone are
                        ' then extended: the start by keoBoSung and the end by giaoCuoi.
                        NapMiter(db, tr, mitDauLocal, center, True, halfMat, partners, False, data.Width)
                        NapMiter(db, tr, mitDauLocal, center, True, -halfMat, partners, False, data.Width)
                        NapMiter(db, tr, mitCuoiLocal, center, False, halfMat, partners, False, data.Width)
                        NapMiter(db, tr, mitCuoiLocal, center, False, -halfMat, partners, False, data.Width)
                        BoSungKeoMiter(work, True, mitDauLocal, keoBoSung)
                        BoSungKeoMiter(work, False, mitCuoiLocal, giaoCuoi)
                    End If

                    Return BuildOutlinePolyline(work, data.Width, mitDauLocal, mitCuoiLocal)
                Finally
                    work.Dispose()
                End Try
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns the first polyline without disposing the rest of the collection. The caller must
        ''' release the other objects, but not through DisposeCollection while still using the
        ''' returned one.
        ''' </summary>
        Private Function FirstPolyline(col As DBObjectCollection) As Polyline
            For Each obj As DBObject In col
                Dim pl As Polyline = TryCast(obj, Polyline)
                If pl IsNot Nothing Then Return pl
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Disposes every object in the collection, including any already returned by
        ''' FirstPolyline.
        ''' </summary>
        Private Sub DisposeCollection(col As DBObjectCollection)
            For Each obj As DBObject In col
                obj.Dispose()
            Next
        End Sub

        ' ======================================================================
        ' HELPER PHAN GIAI CENTERLINE
        ' ======================================================================

        Public Function ResolveCenterlineId(db As Database, tr As Transaction,
                                             id As ObjectId) As ObjectId
            Dim appName As String = WallSettings.Current.AppName
            ' Returns Null for a non-entity, or for an entity without this app's XData.
            Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
            If ent Is Nothing Then Return ObjectId.Null

            Dim rb As ResultBuffer = ent.GetXDataForApplication(appName)
            If rb Is Nothing Then Return ObjectId.Null

            Dim role As String = Nothing, parentHandle As String = Nothing
            ReadMarkers(rb, role, parentHandle)

            ' A centerline resolves to itself. Derived roles (face, hatch, tag, plaster, opening
            ' tag) resolve through their stored parent handle, and any other role gives Null.
            If role = MARK_CENTER Then Return id

            If (role = MARK_FACE OrElse role = MARK_HATCH _
                OrElse role = MARK_TAG OrElse role = MARK_PLASTER _
                OrElse role = MARK_OPTAG) AndAlso parentHandle IsNot Nothing Then
                Dim idGoc As ObjectId = HandleToId(db, parentHandle)
                If idGoc.IsNull Then Return ObjectId.Null

                ' Kiem tra centerline co thuc su nam gan vi tri ent khong.
                ' Neu khong -> centerline sai -> tu tim centerline moi tu vi tri ent.
                Try
                    Dim entEnt As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    Dim clGoc As Curve = TryCast(tr.GetObject(idGoc, OpenMode.ForRead), Curve)
                    If entEnt IsNot Nothing AndAlso clGoc IsNot Nothing Then
                        Dim dataGoc As WallData = ReadWallData(tr, idGoc)
                        ' Tolerance is the parent wall width plus 5000, falling back to 200 when
                        ' the width is unknown or not positive. Example: width 200 gives 5200.
                        Dim nguong As Double =
                        (If(dataGoc IsNot Nothing AndAlso dataGoc.Width > 0, dataGoc.Width, 200) + 5000)
                        Dim ctMatExt As Extents3d = entEnt.GeometricExtents
                        ' The test point is the centre of the entity's bounding box with Z set to
                        ' 0, compared against the parent curve without extension.
                        Dim diem As New Point3d(
                        (ctMatExt.MinPoint.X + ctMatExt.MaxPoint.X) / 2.0,
                        (ctMatExt.MinPoint.Y + ctMatExt.MaxPoint.Y) / 2.0, 0)
                        ' A parent farther away than the tolerance is treated as the wrong
                        ' centerline, and the nearest wall is searched from the test point
                        ' instead.
                        If clGoc.GetClosestPointTo(diem, False).DistanceTo(diem) > nguong Then
                            Return TimTuongGanDiem(db, tr, diem)
                        End If
                    End If
                Catch
                End Try

                ' If the proximity check throws, for example when extents are not available, the
                ' stored parent is returned unchecked.
                Return idGoc
            End If

            Return ObjectId.Null
        End Function

    End Module
End Namespace

' Places small circles as bearing markers and provides an interactive jig that splits a steel
' polyline at a picked point. DrawBearing repeats a translation jig: each picked point commits one
' circle, and the Fence keyword drops circles wherever a user-drawn line crosses curves.
' CutSteelJig keeps the picked cut point between Sampler and Update. Sampler stores the raw point
' and clears the preview; Update snaps it along the polyline, splits the curve and redraws
' transient pieces and length labels. ClearTransientGraphics must run before each redraw, because
' the transient markers are rebuilt on every Update.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports GI = Autodesk.AutoCAD.GraphicsInterface
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace Shop_Thep_Dam
    Friend Module VeGoiDamMdl
        Friend Sub DrawBearing(shopThepWPF As ShopThepWPF)
            ' The circle c is only a template: every placement clones it, so the template itself
            ' never reaches the database.
            Dim idLayer = AddLayer(Curs.Database, Goi.Layer, False, 1, "CONTINUOUS", False)
            Dim c As New Circle(Point3d.Origin, Vector3d.ZAxis, 5)
            If Not idLayer.IsNull Then c.LayerId = idLayer
            Dim bearings As DBObjectCollection, basePoint As Point3d
            bearings = New DBObjectCollection From {c.Clone()}
            basePoint = Point3d.Origin
            Dim keyword As String = ""
            Dim result = JigTranslationWithoutBasePoint(bearings, basePoint, "Fence Exit", keyword, "Xac dinh vi tri")
            ' The loop continues while points are picked. Any keyword ends the command after the
            ' keyword branch runs, because that branch always reaches Return.
            While result = PromptStatus.OK OrElse result = PromptStatus.Keyword
                If result = PromptStatus.OK Then
                    Dim cir As Circle = bearings(0)
                    ' The jig's clone is drawn at the origin and offset by basePoint, so moving it
                    ' by basePoint's vector puts its center on the picked point.
                    AddColumnItems.Move(cir, basePoint.GetAsVector())
                    cir.AddXdata(Goi.xBearing, cir.Center)
                    cir.ToDatabase(Nothing, Nothing, -1)
                    ' A fresh clone is needed for each round, because the previous circle now
                    ' belongs to the database.
                    bearings = New DBObjectCollection From {c.Clone()}
                    result = JigTranslationWithoutBasePoint(bearings, basePoint, "Fence", keyword, "Xac dinh vi tri")
                Else
                    If Mat_Bang_Dam.Maths.Eq(keyword, "Fence") Then
                        Dim lineGoi = Voids.GetLine(ED())
                        ' Lines of length 100 or less are ignored, and the command ends without
                        ' placing anything.
                        If lineGoi.IsNN AndAlso lineGoi.Length > 100 Then
                            Dim sel = ED().SelectFence(lineGoi.Coordinates, New SelectionFilter({New TypedValue(DxfCode.Start, "*LINE")}))
                            If sel.Status = PromptStatus.OK Then
                                Using t = Curs.Database.TransactionManager.StartTransaction
                                    For Each id As ObjectId In sel.Value.GetObjectIds
                                        Dim crv As Curve = TryCast(id.GetObject(OpenMode.ForRead), Curve)
                                        If crv.IsNN Then
                                            ' Curves on the axis layer returned by LA_TRUC are
                                            ' skipped, so grid axes crossed by the fence get no
                                            ' bearing.
                                            If Not Mat_Bang_Dam.Maths.Eq(crv.Layer, LA_TRUC()) Then
                                                Dim ptso = TimGiaoCat.IntersectWith(crv, lineGoi, Intersect.OnBothOperands)
                                                If ptso.Count > 0 Then
                                                    For Each p In ptso
                                                        Dim pto = CType(p, Point3d)
                                                        Dim b As Circle = bearings(0).Clone
                                                        AddColumnItems.Move(b, pto.GetAsVector())
                                                        ' Fence-placed bearings store the fence line's end
                                                        ' points in their xdata. Picked bearings store their
                                                        ' own center instead.
                                                        b.AddXdata(Goi.xBearing, lineGoi.StartPoint, lineGoi.EndPoint)
                                                        b.ToDatabase(t, Nothing, -1)
                                                    Next
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' Every circle from this fence pass is written under one
                                    ' transaction, and they are all committed together.
                                    t.Commit()
                                End Using
                            End If
                        End If
                    End If
                    Return
                End If
            End While
        End Sub
    End Module

    Public Class CutSteelJig
        Inherits EntityJig

        ''' <summary>
        ''' TuyChonCatThep and CutStyles are parallel lists: GetCutStyles maps a text to a style
        ''' through the same index, so both lists must keep the same order and length.
        ''' </summary>
        Public Shared TuyChonCatThep As New List(Of String) From {"Không", "Tận dụng", "Module 3.9", "Module 5.85", "Module 1.95", "Module 2.925"}
        Public Shared CutStyles As New List(Of CutStyle) From {Global.vallavan.Shop_Thep_Dam.CutStyle.None, Global.vallavan.Shop_Thep_Dam.CutStyle.TanDung, Global.vallavan.Shop_Thep_Dam.CutStyle.Module39, Global.vallavan.Shop_Thep_Dam.CutStyle.Module585, Global.vallavan.Shop_Thep_Dam.CutStyle.Module195, Global.vallavan.Shop_Thep_Dam.CutStyle.Module2925}
        Public Shared Property OverLapSteel As Double = 30
        Public Shared Property MaxSteel As Double = 11700
        Public Shared Property MaxGoi As Double = 2000

        Shared Function ProperSteel() As Double
            ' With the default MaxSteel of 11700, this gives 3900.
            Return MaxSteel / 3
        End Function

        ''' <summary>
        ''' Builds the list of cut styles from the text of each UTs item in the settings window.
        ''' Empty or unknown texts are skipped, and duplicates are removed while first-seen order is
        ''' kept. If no settings window exists, four default styles are returned instead.
        ''' </summary>
        Shared Function GetCutStyles() As List(Of CutStyle)
            Dim r As New List(Of CutStyle)
            If MyCommands._ShopThepSettingsWPF.IsNN Then
                For Each cb In MyCommands._ShopThepSettingsWPF.UTs
                    If String.IsNullOrEmpty(cb.Text) OrElse Not TuyChonCatThep.Contains(cb.Text) Then Continue For
                    r.Add(CutStyles(TuyChonCatThep.IndexOf(cb.Text)))
                Next
                r = r.Distinct.ToList
            Else
                r = New List(Of CutStyle) From {
                            Global.vallavan.Shop_Thep_Dam.CutStyle.TanDung, Global.vallavan.Shop_Thep_Dam.CutStyle.Module39, Global.vallavan.Shop_Thep_Dam.CutStyle.Module585, Global.vallavan.Shop_Thep_Dam.CutStyle.Module195
                            }
            End If
            Return r
        End Function

        Public Shared UsingUsed As Boolean = True
        Public Shared Using1p3 As Boolean = True
        Public Shared Using1p2 As Boolean = True
        Public Shared Using1p4 As Boolean = True
        Public Shared Using1p6 As Boolean = True
        Public Shared Property CutStyle = 1

        Dim _currentPoint, _startPoint, _endPoint As Point3d
        Public Pline2, Pline1 As Polyline
        Dim txt1, txt2 As DBText
        Dim _dk As Double


        Dim _markers As DBObjectCollection = Nothing

        Dim dam As DamBT
        Dim st As SteelInfor


        Public Sub New(polyline As Polyline, dk As Double)
            MyBase.New(polyline)
            Pline2 = polyline
            _startPoint = polyline.StartPoint
            _endPoint = polyline.EndPoint
            ' Before the first Update, the cut point is set to the start of the polyline.
            _currentPoint = polyline.GetClosestPointTo(_startPoint, False)
            _dk = dk
        End Sub
        Dim MienCVS As List(Of Polyline)

        ''' <summary>
        ''' DAm
        ''' </summary>
        Public Sub New(entity As Polyline, dk1 As Double, dams As List(Of DamBT), _st As SteelInfor)
            MyBase.New(entity)
            Dim pline As Polyline = entity
            Pline2 = pline
            _startPoint = pline.StartPoint
            _endPoint = pline.EndPoint
            _currentPoint = pline.GetClosestPointTo(_startPoint, False)
            _dk = dk1
            ' Among beams that have at least one span, picks the one whose extents center is
            ' nearest in 2D to the polyline's middle center. It is Nothing when none qualify.
            dam = If(dams.IsNN AndAlso dams.Count > 0, dams.Where(Function(x) x.Danhsachnhip.Count > 0).OrderBy(Function(x) pline.MiddleCenter.Dist2d(x.Extents.MiddleCenter)).FirstOrDefault, Nothing)

            ' The polylines from DrawMienluc are drawn as extra transients on each Update. They
            ' are kept for the whole jig and are never disposed here.
            If dam.IsNN Then MienCVS = dam.DrawMienluc(2000)
            st = _st
        End Sub

        Protected Overrides Function Update() As Boolean
            ClearTransientGraphics()
            Dim idh As New IntegerCollection()
            _markers = New DBObjectCollection()

            Dim p As Polyline = TryCast(Entity, Polyline)
            ' Returning False for a missing or degenerate polyline tells the jig that nothing was
            ' updated.
            If p Is Nothing OrElse p.Length < 1 Then Return False
            Dim vt As Vector3d, vp As Vector3d
            Dim _realCutPoint As Point3d

            ' The jigged polyline is hidden, so only the two split pieces and their labels show.
            p.Visible = False
            _realCutPoint = p.GetClosestPointTo(_currentPoint, False)
            ' vp points from the curve toward the cursor and later sets which side Pline2 is
            ' shifted to.
            vt = _currentPoint - _realCutPoint
            vp = vt.GetNormal
            Dim Dis = p.GetDistAtPoint(_realCutPoint)
            ' Snaps the cut to a multiple of 50 along the curve with CInt rounding. For example, a
            ' projected distance of 3730 gives 74.6, which rounds to 75, so the cut lands at 3750.
            ' The result is then capped at 11700 and at the polyline's length.
            Dis = CInt(Dis / 50) * 50
            If Dis > 11700 Then Dis = 11700
            If Dis > p.Length Then Dis = p.Length
            ' _currentPoint is overwritten with the snapped point, so the next Sampler compares
            ' the new pick against the snapped location.
            _currentPoint = p.GetPointAtDist(Dis)
            ' If the cut falls at an end of the polyline, the split yields a single piece, and
            ' nothing is drawn.
            Dim plns = p.GetSplitCurves(New Point3dCollection From {_currentPoint}).Cast(Of Polyline).ToList

            Dim tm As GI.TransientManager = GI.TransientManager.CurrentTransientManager

            If plns.Count > 1 Then
                vt = p.GetFirstDerivative(_currentPoint)
                Dim vn = vt.GetNormal
                ' Pline1 is the piece that begins at the original start point. Pline2 is the
                ' remaining piece, and it is reversed if needed so that it ends at the original
                ' end point.
                Pline1 = plns.First(Function(pl) pl.StartPoint.IsEqualTo(_startPoint))
                Pline1.ColorIndex = 1
                Pline2 = plns.Last(Function(pl) Not pl.EndPoint.IsEqualTo(_startPoint))
                Pline2.ColorIndex = 2
                If Not Pline2.EndPoint.IsEqualTo(_endPoint) Then Pline2.ReverseCurve()
                ' Moves Pline2's first vertex back along the tangent by OverLapSteel × _dk to form
                ' the lap. For example, 30 × 20 = 600 units of overlap. Pline2's label length
                ' therefore includes the lap.
                Pline2.SetPointAt(0, (Pline2.StartPoint - vn.GetNormal * OverLapSteel * _dk).Convert2d(New Plane()))
                _markers.Add(Pline2)
                _markers.Add(Pline1)
                txt1 = New DBText()
                txt1.SetDatabaseDefaults()
                Dim d1 = Pline1.Length
                Dim pd = Pline1.GetPointAtDist(d1 / 2)
                vt = Pline1.GetFirstDerivative(pd)
                Dim v1 As Vector3d = vt.GetNormal
                Dim v2 = v1.CrossProduct(Vector3d.ZAxis)
                ' Each label sits 50 units to one side of the middle of its piece and is rotated
                ' to follow the piece's direction there.
                txt1.Position = pd - v2 * 50
                txt1.TextString = d1.ToString("F0")
                txt1.Height = 250
                txt1.ColorIndex = 3
                txt1.WidthFactor = 1
                txt1.Rotation = v1.AngleOnPlane(New Plane())
                Dim d2 = Pline2.Length
                txt2 = New DBText()
                txt2.SetDatabaseDefaults()
                ' Pline2 is shifted 50 units toward the cursor side, so the overlapping lap does
                ' not draw on top of Pline1.
                Pline2.TransformBy(Matrix3d.Displacement(vp * 50))

                pd = Pline2.GetPointAtDist(d2 / 2)
                vt = Pline2.GetFirstDerivative(pd)
                vt = vt.GetNormal
                v2 = vt.CrossProduct(Vector3d.ZAxis)
                txt2.Position = pd - v2 * 50
                ' "%%c" is AutoCAD's diameter symbol code. The diameter is appended only when a
                ' SteelInfor was supplied.
                txt2.TextString = d2.ToString("F0") & If(sxBasic.VbLanguageExts.IsNN(st), "%%c" & st.DK, "")

                txt2.Height = 250
                txt2.ColorIndex = 3
                txt2.WidthFactor = 1
                txt2.Rotation = vt.AngleOnPlane(New Plane())
                _markers.Add(txt1)
                _markers.Add(txt2)

                ' Every transient uses the same Main mode and subdrawing value 128, with an empty
                ' viewport collection.
                tm.AddTransient(Pline1, GI.TransientDrawingMode.Main, 128, idh)

                tm.AddTransient(Pline2, GI.TransientDrawingMode.Main, 128, idh)
                tm.AddTransient(txt1, GI.TransientDrawingMode.Main, 128, idh)
                tm.AddTransient(txt2, GI.TransientDrawingMode.Main, 128, idh)
                If sxBasic.VbLanguageExts.IsNN(MienCVS) AndAlso MienCVS.Count > 0 Then
                    For Each cv In MienCVS

                        tm.AddTransient(cv, GI.TransientDrawingMode.Main, 128, idh)
                    Next

                End If

            End If


            Return True
        End Function

        ''' <summary>
        ''' The rebuilt markers are erased and disposed, because Update creates new ones each time.
        ''' The MienCVS polylines are only erased, because the same objects are added again on the
        ''' next Update.
        ''' </summary>
        Sub ClearTransientGraphics()
            Dim tm As GI.TransientManager = GI.TransientManager.CurrentTransientManager
            Dim idh As New IntegerCollection()

            If _markers IsNot Nothing Then
                For Each ent As DBObject In _markers
                    tm.EraseTransient(ent, idh)
                    ent.Dispose()
                Next
            End If
            If sxBasic.VbLanguageExts.IsNN(MienCVS) AndAlso MienCVS.Count > 0 Then
                For Each cv In MienCVS
                    tm.EraseTransient(cv, idh)
                Next

            End If

        End Sub

        Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
            Dim ppo As New JigPromptPointOptions(vbLf & "Chọn vị trí điểm cắt:") With {
                .BasePoint = _currentPoint,
                .UseBasePoint = False
            }
            Dim ppr As PromptPointResult = prompts.AcquirePoint(ppo)

            If ppr.Status = PromptStatus.OK Then
                ' An unchanged point returns NoChange, so Update is not called and the current
                ' preview stays.
                If ppr.Value.IsEqualTo(_currentPoint) Then
                    Return SamplerStatus.NoChange
                Else
                    _currentPoint = ppr.Value
                    ClearTransientGraphics()
                    Return SamplerStatus.OK
                End If
            Else
                ' Any status other than OK clears the preview and cancels the jig.
                ClearTransientGraphics()
                Return SamplerStatus.Cancel
            End If
        End Function
    End Class
End Namespace

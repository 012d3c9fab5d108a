' Supplies helpers for the panel-in-place commands: a keyword handler that stores prompt answers
' under the vallaVan\\PIP registry key, builders for arrow and rounded-outline polylines,
' conversion of curves to regions, division of curves into points, and TrimByOutside, which clips
' panel rectangles against a boundary. TrimByOutside reads the panel sizes and gap that KwordVoid
' stores, so values set through the prompts (or the defaults) decide how panels are classified.
' All region building goes through ToRegionSimple, which closes the curve it is given, so the
' caller's polylines are changed in place. Panels with color index 4 go to separate FULL1 layers
' in every output.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports DBV = Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Panel_in_place.MyCommands
Imports vallavan.Mat_Bang_Dam.RegionOps
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace Panel_in_place
Module PIPExts
    Public Const XName As String = "vallaVan.PIP.Pan"
    ''' <summary>
    ''' Running number kept as text; KwordVoid reloads it from the registry after the prompt, and
    ''' CInt(Number) needs it to hold numeric text.
    ''' </summary>
    Public Property Number As String
    ''' <summary>
    ''' Space-separated keyword list for the panel prompts; KwordVoid matches each chosen keyword
    ''' against these names.
    ''' </summary>
    Public PIPkwords As String = "Width Height Number Language Method Style SUmmary Offset Count"

    ''' <summary>
    ''' Returns False when any sub-prompt does not end with OK, and also after Count, which runs a
    ''' count instead of storing a value; every other keyword returns True once its value is stored.
    ''' </summary>
    Public Function KwordVoid(StringResult As String) As Boolean

        If StringResult.Any("Number") Then
            ' The prompt accepts 1 to 10000 and uses the current Number as its default. The stored
            ' value is then read back so the property matches the registry.
            If Vars.GetInt("vallaVan\\PIP", "Number", vbLf & "Nhập Số thứ tự ", CInt(Number), True, False, False, 1, 10000) <> PromptStatus.OK Then Return False
            Number = Regs.Get("vallaVan\\PIP", "Number", Number, Nothing)
        ElseIf StringResult.Any("Language") Then
            If Vars.Kword("vallaVan\\PIP", "Language", "ENG VNI", "VNI", "") <> PromptStatus.OK Then Return False
        ElseIf StringResult.Any("Count") Then
            PanelInCounting(False, True)
            Return False
        ElseIf StringResult.Any("Summary") Then
            Vars.TrueFalseToggle("vallaVan\\PIP", "Summary", True, "Bật", "Tắt")
        ElseIf StringResult.Any("Method") Then
            If Vars.Kword("vallaVan\\PIP", "Method", "Select picK", "picK", "Chọn phương thức lấy đường norlazo") <> PromptStatus.OK Then Return False
        ElseIf StringResult.Any("STyle") Then
            ' Offers the name of every style in ArrangeSorts.SupportStyles, with Single as the
            ' default.
            If Vars.Kword("vallaVan\\PIP", "ArrangeStyle", String.Join(" ", ArrangeSorts.SupportStyles.Select(Function(x) x.ToString)), ArrangeStyle.Single.ToString, "") <> PromptStatus.OK Then Return False
            ' The follow-up prompt depends on the style just stored: Sole asks for a stagger
            ' divisor from 2 to 4, Double asks for the second panel height H1, and DSole asks for
            ' its own divisor. Other styles need no more input.
            Select Case Regs.Get("vallaVan\\PIP", "ArrangeStyle", ArrangeStyle.Single.ToString, Nothing).ToEnum(ArrangeStyle.Single)
                Case ArrangeStyle.Sole
                    If Vars.GetInt("vallaVan\\PIP", "SoleDistance", "Khoảng lệch sole (1/2 1/3 hoặc 1/4)", 2, False, False, False, 2, 4) <> PromptStatus.OK Then Return False
                Case ArrangeStyle.Double
                    If Vars.Get("vallaVan\\PIP", "H1", "Chiều cao", 100.0, True, False, False) <> PromptStatus.OK Then Return False
                Case ArrangeStyle.DSole
                    If Vars.GetInt("vallaVan\\PIP", "SoleDistance1", "Khoảng lệch sole1 (1/2 1/3 hoặc 1/4)", 2, False, False, False, 2, 4) <> PromptStatus.OK Then Return False
            End Select
        ElseIf StringResult.Any("Offset") Then
            ' Offset is stored under its keyword with a default of 0; TrimByOutside adds it to
            ' every panel size and uses half of it at each edge.
            Dim val = Vars.Get("vallaVan\\PIP", StringResult, "", 0.0, True, True, False)
            If val <> PromptStatus.OK Then Return False
        Else
            ' Any other keyword, such as Width or Height, is stored under its own name with a
            ' default of 0.6. These are the keys TrimByOutside reads.
            Dim val = Vars.Get("vallaVan\\PIP", StringResult, "", 0.6, True, False, False)
            If val <> PromptStatus.OK Then Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Builds a polyline arrow whose tip is at p2 and whose tail is at p1: a tapered head of length
    ''' d that widens from 0 to w, then a shaft of constant width cstw.
    ''' </summary>
    <Extension()>
    Public Function CreateArrow(p1 As Point3d, p2 As Point3d, Optional d As Double = 30, Optional w As Double = 30,
                                Optional cstw As Double = 10, Optional absolute As Boolean = False) As Polyline

        ' Coincident points give no direction, so no arrow is made.
        If p2.Dist2d(p1) < 0.0000000001 Then Return Nothing
        ' Sizes are treated as percentages of the p1-p2 distance unless absolute is set and the
        ' distance is at least d. For example, with a distance of 200 and the defaults, the head
        ' is 60 long, 60 wide, and the shaft is 20 wide. With absolute set, d=30 and a distance of
        ' 20, the sizes fall back to percentages, giving a head of 6.
        If Not absolute OrElse p2.Dist2d(p1) < d Then
            d = p2.Dist2d(p1) * d / 100
            w = p2.Dist2d(p1) * w / 100
            cstw = p2.Dist2d(p1) * cstw / 100
        End If
        ' The unit vector runs from p2 toward p1, so pt lies d back from the tip along the shaft.
        Dim vtUnit As Vector3d = p2.GetVectorTo(p1).GetNormal()
        Dim pt As Point3d = p2 + d * vtUnit
        Dim pl As New Polyline()
        Dim inc As Int32 = 0
        ' Increment runs before inc - 1 is read, so the three calls insert at indexes 0, 1 and 2
        ' in turn.
        pl.AddVertexAt(Math.Min(System.Threading.Interlocked.Increment(inc), inc - 1), New Point2d(p2.X, p2.Y), 0, 0, w)
        pl.AddVertexAt(Math.Min(System.Threading.Interlocked.Increment(inc), inc - 1), New Point2d(pt.X, pt.Y), 0, cstw, cstw)
        pl.AddVertexAt(Math.Min(System.Threading.Interlocked.Increment(inc), inc - 1), New Point2d(p1.X, p1.Y), 0, cstw, cstw)
        Return pl
    End Function


    ''' <summary>
    ''' Clips each panel polyline in dbs to the boundary minus the holes. Partly covered panels are
    ''' added to InterRegions as regions; wholly covered panels are added to plsfull. The function
    ''' returns one region built from the boundary. Both lists must already exist, and dbs is
    ''' expected to hold polylines only.
    ''' </summary>
    Public Function TrimByOutside(dbs As DBObjectCollection, _Bound_Curve As Curve, _holes As List(Of Curve),
                                  ByRef plsfull As List(Of Curve), ByRef InterRegions As List(Of Region)) As Region
        Dim _TrimAttachFirst As Boolean = True

        ' The gap is added to every nominal size, so the area thresholds below compare against a
        ' panel's pitch rather than its net size.
        Dim _VerticalOff As String = Regs.Get("vallaVan\\PIP", "Offset", 0.0, Nothing)
        Dim _VerticalHeight As Double = Regs.Get("vallaVan\\PIP", "H1", 0.6, Nothing).ToDouble(0) + _VerticalOff
        Dim _VerticalWidth As Double = Regs.Get("vallaVan\\PIP", "Height", 0.6, Nothing).ToDouble(0) + _VerticalOff
        Dim _HorizonWidth As Double = Regs.Get("vallaVan\\PIP", "Width", 0.6, Nothing).ToDouble(0) + _VerticalOff
        ' With a gap, the boundary is offset by half the gap (negative distance) and the holes by
        ' half the gap the other way, so panels keep half a gap clear of each edge.
        Dim lastFullRegion As Region = If(_VerticalOff > 0.00001,
                                         _Bound_Curve.GetFirstOffset(-0.5 * _VerticalOff).ToRegionSimple(),
                                         _Bound_Curve.ToRegionSimple())

        ' When the offset boundary cannot become a region, the boundary curve is added to the
        ' database and Nothing is returned.
        If lastFullRegion Is Nothing Then
            MsgBox("Không thể tạo đường norlazo Offset: ")
            _Bound_Curve.ToDatabase(Nothing, Nothing, -1)
            Return Nothing
        End If

        For Each hole In _holes
            Dim tempoffregion = If(_VerticalOff > 0.00001,
                                         If(hole.GetFirstOffset(0.5 * _VerticalOff), hole).ToRegionSimple(),
                                         hole.ToRegionSimple())
            ' A hole whose region cannot be built is skipped instead of stopping the trim.
            If tempoffregion IsNot Nothing Then lastFullRegion.BooleanOperation(BooleanOperationType.BoolSubtract, tempoffregion)
        Next
        Dim curs As New DBObjectCollection
        Dim i As Integer = 0
        For Each item As DBObject In dbs
            Dim pl As Polyline = TryCast(item, Polyline)
            ' Color index 4 marks panels that use the H1 height; every other color uses Height.
            Dim _myVdim As Double = If(pl.ColorIndex = 4, _VerticalHeight, _VerticalWidth)
            Dim tmpregion As Region = pl.ToRegionSimple
            ' The boolean intersect changes the region it works on, so a clone is used, leaving
            ' lastFullRegion whole for the next panel.
            Using cloneRegion As Region = TryCast(lastFullRegion.Clone, Region)
                tmpregion.BooleanOperation(BooleanOperationType.BoolIntersect, cloneRegion)
            End Using
            ' Classification is by the ratio of clipped area to nominal area. With Width and
            ' Height 0.6 and no gap, the nominal area is 0.36. A clipped area of 0.2 makes a cut
            ' panel, 0.3598 (above 0.35964) makes a full panel, and anything at or below 0.00036
            ' is dropped as outside.
            If tmpregion.Area > 0.001 * _HorizonWidth * _myVdim AndAlso tmpregion.Area < 0.999 * _HorizonWidth * _myVdim Then
                ' A cut piece is shrunk by half the gap through a polyline round trip. It is
                ' replaced only when the offset gives a region of real area.
                If _VerticalOff > 0.00001 Then
                    Dim plc As Curve = tmpregion.ToPolylineSingle
                    If plc IsNot Nothing Then
                        plc = plc.GetFirstOffset(-0.5 * _VerticalOff)
                        If plc.IsNN Then
                            Dim offReg = plc.ToRegionSimple
                            If offReg IsNot Nothing AndAlso offReg.Area > 0.001 Then tmpregion = offReg
                        End If

                    End If
                End If
                Tbls.SetLayer(tmpregion, If(pl.ColorIndex = 4, "vallaVan.PIP.PAN.FULL1", "vallaVan.PIP.PAN.FULL"))
                tmpregion.ColorIndex = pl.ColorIndex
                InterRegions.Add(tmpregion)
            ElseIf tmpregion.Area > 0.999 * _HorizonWidth * _myVdim Then
                Tbls.SetLayer(pl, If(pl.ColorIndex = 4, "vallaVan.PIP.PAN.FULL1", "vallaVan.PIP.PAN.FULL"))
                i += 1
                plsfull.Add(If(_VerticalOff > 0.00001, If(pl.GetFirstOffset(-0.5 * _VerticalOff), pl), pl))
                curs.Add(pl)
                ' _TrimAttachFirst is fixed at True, so each full panel also appears in
                ' InterRegions with the panel's color and layer.
                If _TrimAttachFirst Then
                    InterRegions.Add(((If(_VerticalOff > 0.00001, If(pl.GetFirstOffset(-0.5 * _VerticalOff), pl), pl))).ToRegionSimple)
                    InterRegions.Last.ColorIndex = pl.ColorIndex
                    InterRegions.Last.Layer = pl.Layer

                End If

            End If

        Next
        Dim dbcol As DBObjectCollection
        Dim returnRegion As Region = Nothing
        Try
            ' With _TrimAttachFirst set, the result is built from the exploded boundary; otherwise
            ' the full panels are united into it.
            dbcol = Region.CreateFromCurves(If(_TrimAttachFirst, _Bound_Curve.Explode, curs))
            returnRegion = TryCast(dbcol(0), Region)
            ' CreateFromCurves can return one region per closed loop, so every extra region is
            ' united into the first.
            If dbcol.Count > 1 Then
                For idx = 0 To dbcol.Count - 2
                    returnRegion.BooleanOperation(BooleanOperationType.BoolUnite, TryCast(dbcol(idx + 1), Region))
                Next

            End If
            ' The half-gap shrink of the combined region runs only when _TrimAttachFirst is False.
            If _VerticalOff > 0.00001 AndAlso Not _TrimAttachFirst Then
                Dim plc As Curve = returnRegion.ToPolylineSingle
                If plc IsNot Nothing Then
                    plc = plc.GetFirstOffset(-0.5 * _VerticalOff)
                    If plc IsNot Nothing Then
                        Dim offReg = plc.ToRegionSimple
                        If offReg IsNot Nothing AndAlso offReg.Area > 0.001 Then returnRegion = offReg
                    End If
                End If
            End If

            ' Only a region with positive area is placed on the vallaVan.PIP.Region layer with
            ' color 4.
            If returnRegion IsNot Nothing AndAlso returnRegion.Area > 0 Then Tbls.SetLayer(returnRegion, "vallaVan.PIP.Region") : returnRegion.ColorIndex = 4
        Catch ex As Exception
            EDs.WriteLine("Cannot create combine Region: " & ex.Message, "")

        End Try
        Return returnRegion
    End Function
    ''' <summary>
    ''' Closes the curve in place when it is a Polyline or Polyline2d, explodes it, and returns only
    ''' the first region that CreateFromCurves builds. Any exception is printed and gives Nothing.
    ''' </summary>
    <Extension()>
    Public Function ToRegionSimple(curve As DBV.Curve) As DBV.Region

        Dim reg As DBV.Region = Nothing
        Dim pl = TryCast(curve, DBV.Polyline)
        Dim pl2d = TryCast(curve, DBV.Polyline2d)
        Try
            If pl IsNot Nothing Then pl.Closed = True
            If pl2d IsNot Nothing Then pl2d.Closed = True

            Dim dbcol As DBV.DBObjectCollection = DBV.Region.CreateFromCurves(curve.Explode)
            Return TryCast(dbcol(0), DBV.Region)

        Catch ex As Exception
            EDs.Princ("FromCurve: " & ex.Message, "")
        End Try

        Return reg
    End Function

    ''' <summary>
    ''' Builds a closed outline whose corners are replaced by arcs. The straight runs come from
    ''' SplitToRoundedPointList.
    ''' </summary>
    <Extension()>
    Public Function ToRoundedPolyline(pts As List(Of Point3d), Optional angleDeg As Double = 90) As Polyline

        ' Math.Atan(1) is π/4, so b = tan(angle/4), the bulge of an arc spanning angleDeg. For 90,
        ' b ≈ 0.4142.
        Dim b As Double = Math.Tan(angleDeg * Math.Atan(1) / 180)
        Dim lp = pts.SplitToRoundedPointList
        Dim rou As New Polyline
        For Each pt In lp
            ' The points come in pairs, one near each end of each edge, so a vertex at an odd
            ' index starts the arc that turns the corner to the next edge. The sign follows the
            ' winding so every arc bulges outward. IndexOf finds the first match, so the closing
            ' copy of the first point gets bulge 0.
            rou.AddVertexAt(rou.NumberOfVertices, pt.To2d, If(lp.IndexOf(pt) Mod 2 = 1, If(Mat_Bang_Dam.Coords.IsClockwise(lp), -b, b), 0), 0, 0)
        Next
        rou.Closed = True
        Return rou
    End Function
    <Extension()>
    Public Function ToRoundedPolyline(e3d As DBV.Extents3d, Optional angleDeg As Double = 90) As DBV.Polyline
        Return e3d.CoordinatesFull.ToRoundedPolyline(angleDeg)
    End Function
    ''' <summary>
    ''' For each consecutive pair of input points, adds (through AddIf) two points obtained with
    ''' mdl_ve.Polar at distance c from the segment's ends. It then repeats the first point to close
    ''' the list.
    ''' </summary>
    <Extension()>
    Private Function SplitToRoundedPointList(_pts As List(Of Point3d)) As List(Of Point3d)

        Dim ext = New Extents3d(New Point3d(_pts.Select(Function(x) x.X).Min, _pts.Select(Function(x) x.Y).Min, 0),
                                    New Point3d(_pts.Select(Function(x) x.X).Max, _pts.Select(Function(x) x.Y).Max, 0))

        Dim pts As List(Of Point3d) = New List(Of Point3d)
        ' The cut length is 15% of the smaller side of the bounding box. For a 100 by 40 box, c is
        ' 6.
        Dim c = 0.15 * Math.Min(ext.Height(), ext.Width())

        Dim i As Int32 = 0
        Do While i < _pts.Count - 1
            Dim li1 As New Line(_pts(i), _pts(i + 1))
            Dim p1 As Point3d = mdl_ve.Polar(li1.StartPoint, li1.EndPoint, c)
            Dim p2 As Point3d = mdl_ve.Polar(li1.EndPoint, li1.StartPoint, c)
            pts.AddIf(p1, p2)
            i += 1
        Loop
        pts.Add(pts.First)

        Return pts
    End Function

    ''' <summary>
    ''' Straight polyline segments give only their end vertices; arc segments are also sampled along
    ''' their length.
    ''' </summary>
    <Extension()>
    Public Function DividePts(input As Curve, Optional mind As Double = 0.1, Optional number As Double = 10) As Point3dCollection
        '*** trả về điểm chia đoạn curve  *****************************
        '*** input: curve input phải là Line ,Polyline, Polyline2d  ***
        '*** mind=-1: Default chia làm 10 đoạn ***
        '*** mind khác -1: khoảng chia > 0.1 hoặoc mind cho trước ***
        ' Returns a list of points that divide the curve into mind or number of segments
        ' curve: what curve do you want to divide
        ' numDivideisions: If you don't know the minimum distance between each point then define how many divisions you would like from the curve
        Dim list As New Point3dCollection
        Dim curveO = TryCast(input, Polyline)

        If curveO IsNot Nothing Then
            Dim vCount = curveO.NumberOfVertices
            Dim nextItemIndex As Integer = 0
            list.Add(curveO.GetPoint3dAt(nextItemIndex))
            ' Get our start parameter
            Dim nextItemParameter As Double = curveO.GetParameterAtDistance(0)
            ' Polyline vertex i sits at parameter i, so nextItemParameter and nextItemParameter +
            ' 1 bound the current segment.
            If vCount > 1 Then
                ' Loop through all the vertices of the polyline
                For i As Integer = 1 To vCount - 1

                    ' Get the bulge for this vertex
                    Dim poly As Double = curveO.GetBulgeAt(i - 1)

                    ' If the bulge is zero we can save some CPU by simply
                    ' adding the vertex

                    If poly = 0 Then
                        list.Add(curveO.GetPoint3dAt(i))
                    Else

                        ' Get the portion of this segment
                        Dim distAtParameter = curveO.GetDistanceAtParameter(nextItemParameter)
                        Dim arcLength = curveO.GetDistanceAtParameter(nextItemParameter + 1) - curveO.GetDistanceAtParameter(nextItemParameter)
                        ' Start by moving along the amount of minimum dist or hard divide amount
                        Dim prevDist As Double = If(mind < 0, arcLength / number, mind)
                        ' Points are added at each step strictly inside the arc. With an arc
                        ' length of 1.0 and mind 0.3, points fall at 0.3, 0.6 and 0.9, then the
                        ' end vertex is added. A negative mind switches to arcLength/number steps,
                        ' and a mind of zero would not advance the loop.
                        Do While (prevDist < arcLength)
                            list.Add(curveO.GetPointAtDist(distAtParameter + prevDist))
                            prevDist += If(mind < 0, arcLength / number, mind)
                        Loop
                        list.Add(curveO.GetPoint3dAt(i))
                    End If
                    ' Increment our parameter counter
                    nextItemParameter = nextItemParameter + 1
                Next

                ' A closed polyline also has a segment from the last vertex back to vertex 0, so
                ' that segment is handled the same way.
                If curveO.Closed Then

                    Dim poly As Double = curveO.GetBulgeAt(vCount - 1)

                    ' If the bulge is zero we can save some CPU by simply
                    ' adding the vertex
                    If poly = 0 Then
                        list.Add(curveO.GetPoint3dAt(0))
                    Else

                        ' Get the portion of this segment
                        Dim distAtParameter = curveO.GetDistanceAtParameter(nextItemParameter)
                        Dim arcLength = curveO.GetDistanceAtParameter(nextItemParameter + 1) - curveO.GetDistanceAtParameter(nextItemParameter)
                        ' Start by moving along the amount of minimum dist or hard divide amount
                        Dim prevDist As Double = If(mind < 0, arcLength / number, mind)
                        Do While (prevDist < arcLength)
                            list.Add(curveO.GetPointAtDist(distAtParameter + prevDist))
                            prevDist += If(mind < 0, arcLength / number, mind)
                        Loop
                        list.Add(curveO.GetPoint3dAt(0))
                    End If

                End If
            End If

        Else
            Dim curve2d = TryCast(input, Polyline2d)

            If curve2d IsNot Nothing Then
                Dim lp = New Polyline
                Dim tp = ObjectId.Null
                curve2d = TryCast(curve2d.Clone, Polyline2d)
                ' A clone is added to the database only when the input has no ObjectId; tp stays
                ' Null otherwise. The temporary entity is deleted once the conversion has run.
                If input.ObjectId = ObjectId.Null Then tp = curve2d.ToDatabase(Nothing, Nothing, -1)

                lp.ConvertFrom(curve2d, False)
                Utils.Delete(tp)
                ' The converted lightweight polyline goes through the polyline branch, so
                ' Polyline2d input is divided the same way.
                Return lp.DividePts(mind, number)
            Else
                ' A line gives just its two endpoints; any other curve type gives an empty
                ' collection.
                Dim line = TryCast(input, Line)
                If line IsNot Nothing Then
                    list.Add(line.StartPoint)
                    list.Add(line.EndPoint)
                End If
            End If

        End If
        Return list
    End Function

End Module
End Namespace

' Builds 3D rebar solids inside single-footing foundations that the user selects. For each
' selected object that Khoi3d.ReadFrom reads as a HinhMongDon, ModelRebarCmdMethod scans the same
' selection again for polylines and block references whose bounds midpoint lies inside the
' foundation's extents and that carry the VerHor xdata. It turns each one into swept solids:
' evenly spaced straight bars, optional bent bars when the foundation's root xdata flag is set, a
' stack of fixed-size loops, or hooked vertical bars for block references. Both CreateRebar
' overloads sweep a circular profile along a 3D polyline path and tag the result with xdata. All
' of the work happens in one transaction that is committed at the end.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.HinhKhoi3d
Imports vallavan.sxBasic.VbLanguageExts
Imports Autodesk.AutoCAD.Runtime

Namespace ModelRebarFoundation.ModelRebar
''' <summary>
''' Holds the command entry point and two private CreateRebar overloads that turn 3D paths into
''' swept round solids.
''' </summary>
Public Class ModelRebarCmd
    ''' <summary>
    ''' Reads the selection once, then uses it twice: the outer loop looks for foundations and the
    ''' inner loop looks for rebar markers inside each foundation. Markers must be selected together
    ''' with their foundation, or they are not found.
    ''' </summary>
    Public Shared Sub ModelRebarCmdMethod()

        ' Get the current document and database
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument

        ' Create a new PromptSelectionOptions object
        Dim selOptions As New PromptSelectionOptions()

        ' Use the editor object from the active document 
        ' to select objects and show it in a variable
        Dim selectionRes As PromptSelectionResult = doc.Editor.GetSelection(selOptions)

        ' Create an empty list for selected objects and transfer 
        ' the contents of the PromptSelectionResult if the user 
        ' inputs were correct
        If selectionRes.Status = PromptStatus.OK Then

            ' Create an empty ObjectId list and
            Dim objectIdList As List(Of ObjectId) = selectionRes.Value.GetObjectIds().ToList()
            ' Xdata application names. The root model tag is read from the foundation, and the
            ' VerHor tag is read from each rebar marker.
            Const TagGroup_Referent_Model_Sec = "MIVELIA.HK3.TTH"
            Const TagGroup_Referent_Model_VerHor = "MIVELIA.VHH.TTH"
            Const TagGroup_Root_Model = "MIVELIA.HK3.TCT.MB"

            ' Start a transaction
            Using tr As Transaction = doc.TransactionManager.StartTransaction()

                ' Open the BlockTable for read
                Dim bt As BlockTable = tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead)

                ' Open the BlockTableRecord for write
                Dim btr As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForWrite)

                ' Loop through each object Id on the list
                Dim offSetModel As Integer = 50
                ' Every selected id is tried as a foundation; non-foundations fall through the
                ' HinhMongDon check and produce nothing.
                For Each objId As ObjectId In objectIdList
                    ' Open the object for read
                    Dim ent As Entity = TryCast(tr.GetObject(objId, OpenMode.ForRead), Entity)

                    Dim lst_Foundation_Root_Model_Sec = XdataUtilities.GetXdataObjects(tr, objId, TagGroup_Referent_Model_Sec)
                    Dim lst_Foundation_Root_Model = XdataUtilities.GetXdataObjects(tr, objId, TagGroup_Root_Model)
                    ' The third value of the root xdata is turned into a string; a missing or
                    ' short xdata list gives an empty string and leaves Is4Rebar False.
                    Dim ListRebarBot = If(sxBasic.VbLanguageExts.IsNN(lst_Foundation_Root_Model) AndAlso lst_Foundation_Root_Model.Count > 2, lst_Foundation_Root_Model(2).Value & "", "")
                    Dim Is4Rebar As Boolean = False
                    If Not String.IsNullOrEmpty(ListRebarBot) AndAlso ListRebarBot.contains("$") Then
                        ' The value is a "$"-separated record, and field 21 equal to "1" switches
                        ' on the extra bent bars. The record needs at least 22 fields, otherwise
                        ' the flag stays False.
                        Dim xData = ListRebarBot.split("$")
                        If xData.Length > 21 AndAlso xData(21).Equals("1") Then
                            Is4Rebar = True
                        End If
                    End If
                    ' Only objects that ReadFrom returns non-null for, with LoaiKhoi equal to
                    ' HinhMongDon, are processed; an.h1 from this result later sets the bent-bar
                    ' leg height.
                    Dim an = Khoi3d.ReadFrom(ent, Nothing, True, True)
                    If sxBasic.VbLanguageExts.IsNN(an) AndAlso an.LoaiKhoi = Khoi3dType.HinhMongDon Then
                        ' The foundation's world extents drive all placement. Bounds.Value
                        ' requires the entity to have extents, otherwise reading Value throws.
                        Dim rangeModel = ent.Bounds.Value
                        Dim minModel = rangeModel.MinPoint
                        Dim maxModel = rangeModel.MaxPoint
                        Dim WidthModel = rangeModel.MaxPoint.X - rangeModel.MinPoint.X
                        Dim HeightModel = rangeModel.MaxPoint.Y - rangeModel.MinPoint.Y
                        ' Block-reference markers are collected here with their bar radius and
                        ' handled after the scan, because their hooks depend on row and column
                        ' order.
                        Dim dictModelRebarTheHang As New Dictionary(Of BlockReference, Integer)
                        For Each objModelRebar As ObjectId In objectIdList
                            ' Each entity in the selection is opened for write, including the
                            ' foundation itself. Entities without the VerHor xdata are skipped
                            ' further down.
                            Dim entModelRebar As Entity = TryCast(tr.GetObject(objModelRebar, OpenMode.ForWrite), Entity)
                            If Not entModelRebar.Bounds.HasValue Then
                                Continue For
                            End If
                            Dim minModelRebar As Point3d = entModelRebar.Bounds.Value.MinPoint
                            ' Despite its name, this is the midpoint of the entity's bounding box
                            ' (min plus half the diagonal). A marker counts as belonging to this
                            ' foundation only if that midpoint passes the Inside test against the
                            ' foundation extents.
                            Dim maxModelRebar As Point3d = entModelRebar.Bounds.Value.MinPoint + entModelRebar.Bounds.Value.MinPoint.GetVectorTo(entModelRebar.Bounds.Value.MaxPoint) * 0.5
                            If Not maxModelRebar.Inside(rangeModel) Then
                                Continue For
                            End If
                            Dim lst_Foundation_Root_Rebar As List(Of TypedValue) = XdataUtilities.GetXdataObjects(tr, objModelRebar, TagGroup_Referent_Model_VerHor)
                            If lst_Foundation_Root_Rebar.Count > 0 Then
                                ' The seventh VerHor value is parsed as an integer and halved to
                                ' give the bar radius, so "20" gives 10. A list shorter than seven
                                ' values or a non-integer value throws here.
                                Dim leghtRebar As Double = Integer.Parse(lst_Foundation_Root_Rebar(6).Value.ToString()) / 2
                                Dim PolyRebar As Polyline = TryCast(entModelRebar, Polyline)
                                Dim blfRebar As BlockReference = TryCast(entModelRebar, BlockReference)
                                If PolyRebar IsNot Nothing Then
                                    ' The second vertex and the second-to-last vertex of the
                                    ' marker polyline give its main run. Comparing their X and Y
                                    ' spans, with a tolerance of 1 unit, decides between a
                                    ' horizontal bar set, a vertical bar set, or the fixed loop
                                    ' shape.
                                    Dim FirstPoint As Point2d = PolyRebar.GetPoint2dAt(1)
                                    Dim LastPoint As Point2d = PolyRebar.GetPoint2dAt(PolyRebar.NumberOfVertices - 2)
                                    Dim widthRebar As Double = Math.Abs(LastPoint.X - FirstPoint.X)
                                    Dim HEightRebar As Double = Math.Abs(LastPoint.Y - FirstPoint.Y)
                                    Dim ptrefRebar As Point3d = Point3d.Origin
                                    Dim ptLeghtRebar As Point3d = Point3d.Origin
                                    If widthRebar > HEightRebar + 1 Then
                                        Dim soradinh As Integer = 150
                                        ' Bars are spread over the foundation height minus cover
                                        ' at both edges. With HeightModel 1000 this is 900;
                                        ' 900/150 gives 6 gaps, so the spacing stays 150 and the
                                        ' loop from 0 to 6 makes 7 bars. With 1100 it is 1000/150,
                                        ' rounded up to 7, and the spacing 142.86 is stored as 143
                                        ' because soradinh is an Integer.
                                        Dim lenVer As Double = HeightModel - 2 * offSetModel
                                        Dim soRebar As Double = Math.Ceiling(lenVer / soradinh)
                                        soradinh = lenVer / soRebar
                                        ' Bars that run along the longer side, or the horizontal
                                        ' set when the sides are equal, are raised by one bar
                                        ' diameter (2 * radius) so they sit on top of the bars
                                        ' running the other way.
                                        If WidthModel > HeightModel OrElse WidthModel = HeightModel Then
                                            ptrefRebar = New Point3d(minModel.X + offSetModel, maxModel.Y - offSetModel, 2 * leghtRebar)
                                            ptLeghtRebar = New Point3d(minModel.X + (WidthModel - offSetModel), maxModel.Y - offSetModel, 2 * leghtRebar)
                                        Else
                                            ptrefRebar = New Point3d(minModel.X + offSetModel, maxModel.Y - offSetModel, 0)
                                            ptLeghtRebar = New Point3d(minModel.X + (WidthModel - offSetModel), maxModel.Y - offSetModel, 0)
                                        End If
                                        Dim UpdatePoly(1) As Point3d
                                        UpdatePoly(0) = ptrefRebar
                                        UpdatePoly(1) = ptLeghtRebar

                                        ' This path runs along the top inner edge at Y = maxY - 50
                                        ' and is then lifted by the cover. CreateRebar copies it
                                        ' and shifts the copy down in Y by each offset, so the
                                        ' original path is reused for every bar.
                                        Dim cl3d As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(UpdatePoly), False)
                                        cl3d.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, offSetModel)))

                                        Dim offsetCreate As Integer = 0

                                        '' tao khoi moi
                                        For index = 0 To soRebar
                                            Dim cylinder As Solid3d = CreateRebar(cl3d, offsetCreate, False, leghtRebar)
                                            cylinder.ColorIndex = 6
                                            btr.AppendEntity(cylinder)
                                            tr.AddNewlyCreatedDBObject(cylinder, True)
                                            offsetCreate += soradinh
                                        Next
                                        If Is4Rebar Then
                                            ' Both ends are pulled inward along the bar by one
                                            ' diameter and dropped by one diameter. The second
                                            ' line uses the ptrefRebar value already updated on
                                            ' the line above.
                                            ptrefRebar = ptrefRebar + ptLeghtRebar.GetVectorTo(ptrefRebar).GetNormal * 2 * leghtRebar - Vector3d.ZAxis.GetNormal * 2 * leghtRebar
                                            ptLeghtRebar = ptLeghtRebar - ptLeghtRebar.GetVectorTo(ptrefRebar).GetNormal * 2 * leghtRebar - Vector3d.ZAxis.GetNormal * 2 * leghtRebar
                                            Dim colPon As New Point3dCollection
                                            colPon.Add(ptrefRebar)
                                            ' The path goes from the lowered start, up by an.h1 -
                                            ' 50, across at that height, and back down to the
                                            ' lowered end. The whole path is then lifted by the
                                            ' cover like the straight bars.
                                            colPon.Add(ptrefRebar.Move(0, 0, an.h1 - offSetModel))
                                            colPon.Add(ptLeghtRebar.Move(0, 0, an.h1 - offSetModel))
                                            colPon.Add(ptLeghtRebar)
                                            Dim p3d As New Polyline3d(Poly3dType.SimplePoly, colPon, False)
                                            p3d.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, offSetModel)))
                                            ' The offset restarts at zero so the bent bars use the
                                            ' same spacing positions as the straight bars just
                                            ' created.
                                            offsetCreate = 0
                                            '' tao khoi moi
                                            For index = 0 To soRebar
                                                Dim cylinder As Solid3d = CreateRebar(p3d, offsetCreate, False, leghtRebar)
                                                cylinder.ColorIndex = 6
                                                btr.AppendEntity(cylinder)
                                                tr.AddNewlyCreatedDBObject(cylinder, True)
                                                offsetCreate += soradinh
                                            Next
                                        End If
                                    Else
                                        ' This is the vertical case, mirroring the horizontal one.
                                        ' Bars span the foundation height at X = maxX - 50 and are
                                        ' spread leftward across the width, and CreateRebar is
                                        ' called with isVer True so it shifts in X.
                                        If HEightRebar > widthRebar + 1 Then
                                            Dim soradinh As Integer = 150
                                            ' Same spacing rule as the horizontal set, but applied
                                            ' to the width: for example, WidthModel 1300 gives
                                            ' 1200/150 = 8 gaps at 150.
                                            Dim lenVer As Double = WidthModel - 2 * offSetModel
                                            Dim soRebar As Double = Math.Ceiling(lenVer / soradinh)
                                            soradinh = lenVer / soRebar
                                            If WidthModel < HeightModel Then
                                                ptrefRebar = New Point3d(maxModel.X - offSetModel, minModel.Y + offSetModel, 2 * leghtRebar)
                                                ptLeghtRebar = New Point3d(maxModel.X - offSetModel, minModel.Y + HeightModel - offSetModel, 2 * leghtRebar)

                                            Else
                                                ptrefRebar = New Point3d(maxModel.X - offSetModel, minModel.Y + offSetModel, 0)
                                                ptLeghtRebar = New Point3d(maxModel.X - offSetModel, minModel.Y + HeightModel - offSetModel, 0)
                                            End If

                                            Dim UpdatePoly(1) As Point3d
                                            UpdatePoly(0) = ptrefRebar
                                            UpdatePoly(1) = ptLeghtRebar

                                            Dim cl3d As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(UpdatePoly), False)
                                            cl3d.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, offSetModel)))

                                            Dim offsetCreate As Integer = 0

                                            '' tao khoi moi
                                            For index = 0 To soRebar
                                                ' The vertical set is colored 3, while the
                                                ' horizontal set is colored 6, so the two directions
                                                ' can be told apart.
                                                Dim cylinder As Solid3d = CreateRebar(cl3d, offsetCreate, True, leghtRebar)
                                                cylinder.ColorIndex = 3
                                                btr.AppendEntity(cylinder)
                                                tr.AddNewlyCreatedDBObject(cylinder, True)
                                                offsetCreate += soradinh
                                            Next
                                            If Is4Rebar Then
                                                ptrefRebar = ptrefRebar + ptLeghtRebar.GetVectorTo(ptrefRebar).GetNormal * 2 * leghtRebar - Vector3d.ZAxis.GetNormal * 2 * leghtRebar
                                                ptLeghtRebar = ptLeghtRebar - ptLeghtRebar.GetVectorTo(ptrefRebar).GetNormal * 2 * leghtRebar - Vector3d.ZAxis.GetNormal * 2 * leghtRebar
                                                Dim colPon As New Point3dCollection
                                                colPon.Add(ptrefRebar)
                                                colPon.Add(ptrefRebar.Move(0, 0, an.h1 - offSetModel))
                                                colPon.Add(ptLeghtRebar.Move(0, 0, an.h1 - offSetModel))
                                                colPon.Add(ptLeghtRebar)
                                                Dim p3d As New Polyline3d(Poly3dType.SimplePoly, colPon, False)
                                                p3d.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, offSetModel)))
                                                offsetCreate = 0
                                                '' tao khoi moi
                                                For index = 0 To soRebar
                                                    Dim cylinder As Solid3d = CreateRebar(p3d, offsetCreate, True, leghtRebar)
                                                    cylinder.ColorIndex = 3
                                                    btr.AppendEntity(cylinder)
                                                    tr.AddNewlyCreatedDBObject(cylinder, True)
                                                    offsetCreate += soradinh
                                                Next
                                            End If
                                        Else
                                            ' A marker with neither a clear horizontal nor a clear
                                            ' vertical run gets a fixed-size path measured from
                                            ' the foundation's max corner (Mx, My). Its points are
                                            ' (Mx-615, My-615) → (Mx-615, My-575) → (Mx-875,
                                            ' My-575) → (Mx-875, My-825) → (Mx-625, My-825) →
                                            ' (Mx-625, My-575), then to (Mx-665, My-575). That
                                            ' makes a 250-unit square whose closing leg runs back
                                            ' over the first side, raised by one bar diameter.
                                            Dim pointBGMongDon As Point2d = New Point2d(maxModel.X - 625, maxModel.Y - 575)
                                            ptrefRebar = New Point3d(pointBGMongDon.X + 10, pointBGMongDon.Y - 40, 0)
                                            Dim ptthayRebar As Point3d = New Point3d(ptrefRebar.X, ptrefRebar.Y + 40, 0)
                                            Dim ptvatRebar As Point3d = New Point3d(ptthayRebar.X - 260, ptthayRebar.Y, 0)
                                            Dim ptvatRebar2 As Point3d = New Point3d(ptvatRebar.X, ptvatRebar.Y - 250, 0)
                                            Dim ptvatRebar3 As Point3d = New Point3d(ptvatRebar2.X + 250, ptvatRebar2.Y, 0)
                                            Dim ptvatRebar4 As Point3d = New Point3d(ptvatRebar3.X, ptvatRebar3.Y + 250, 2 * leghtRebar)
                                            ptLeghtRebar = New Point3d(ptvatRebar4.X - 40, ptvatRebar4.Y, 2 * leghtRebar)
                                            Dim allCTRebar(6) As Point3d
                                            allCTRebar(0) = ptrefRebar
                                            allCTRebar(1) = ptthayRebar
                                            allCTRebar(2) = ptvatRebar
                                            allCTRebar(3) = ptvatRebar2
                                            allCTRebar(4) = ptvatRebar3
                                            allCTRebar(5) = ptvatRebar4
                                            allCTRebar(6) = ptLeghtRebar
                                            Dim cylinder As Solid3d = CreateRebar(allCTRebar, leghtRebar)
                                            ' cylinder33 refers to the same solid as cylinder, so
                                            ' both transforms act on one object. It is first moved
                                            ' so its centroid lands on the marker's bounds
                                            ' midpoint, then raised by 100.
                                            Dim cylinder33 As Solid3d = cylinder
                                            cylinder33.TransformBy(Matrix3d.Displacement(cylinder.MassProperties.Centroid.GetVectorTo(maxModelRebar)))
                                            cylinder.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, 100)))
                                            Dim traceRebar As Integer = 150
                                            ' Eleven copies are added at heights of 0, 150, …,
                                            ' 1500 above that position. The template solid is
                                            ' never added to the database, so it is disposed
                                            ' afterwards.
                                            For index = 0 To 10
                                                Dim cyclinder2 = CType(cylinder.Clone(), Solid3d)
                                                Dim vector1 As New Vector3d(0, 0, traceRebar * index)
                                                cyclinder2.TransformBy(Matrix3d.Displacement(vector1))
                                                btr.AppendEntity(cyclinder2)
                                                tr.AddNewlyCreatedDBObject(cyclinder2, True)
                                            Next
                                            cylinder.Dispose()

                                        End If
                                    End If
                                ElseIf blfRebar IsNot Nothing Then
                                    ' The radius is stored as the dictionary's Integer value and
                                    ' is later passed to CreateRebar for the hooked bar.
                                    dictModelRebarTheHang.Add(blfRebar, leghtRebar)
                                End If

                            End If
                        Next
                        If dictModelRebarTheHang.Count > 0 Then
                            ' Block references are grouped into rows by Y rounded to 0.1. Rows are
                            ' ordered from lowest to highest Y, and each row is sorted by X, so
                            ' the first and last entries of a row are its left and right ends.
                            Dim groupByYGroups = dictModelRebarTheHang.GroupBy(Function(x) Math.Round(x.Key.Position.Y, 1)).OrderBy(Function(g) g.Key).Select(Function(g) g.OrderBy(Function(x) Math.Round(x.Key.Position.X, 1)).ToList()).ToList()
                            Dim checkmodel As Boolean = False
                            Dim Angle As Double = Math.PI / 4
                            For i As Integer = 0 To groupByYGroups.Count - 1

                                ' Only the lowest row has checkmodel False, and its hooks point
                                ' toward −Y. From the second row on, the flag stays True and hooks
                                ' point toward +Y.
                                If i = 1 Then
                                    checkmodel = True
                                End If
                                Dim CurrentGroup = groupByYGroups(i)
                                For j As Integer = 0 To CurrentGroup.Count - 1
                                    ' The leftmost bar of a row gets a 300-long hook at 45° toward
                                    ' −X. For a block at (1000, 500) in the lowest row, cos and
                                    ' sin of 45° times 300 give 212.13, so Point1 is (787.87,
                                    ' 287.87).
                                    If j = 0 Then
                                        Dim movX As Double = 0
                                        Dim movy As Double = 0
                                        If checkmodel Then
                                            movX = CurrentGroup(j).Key.Position.X - (300 * Math.Cos(Angle))
                                            movy = CurrentGroup(j).Key.Position.Y + 300 * Math.Sin(Angle)
                                        Else
                                            movX = CurrentGroup(j).Key.Position.X - (300 * Math.Cos(Angle))
                                            movy = CurrentGroup(j).Key.Position.Y - (300 * Math.Sin(Angle))
                                        End If
                                        Dim Point1 As New Point3d(movX, movy, 20)
                                        ' If the hook end falls outside the foundation, angles of
                                        ' 45° plus and minus k·45° for k = 0 to 7 are tried until
                                        ' one lands inside. If none does, Point1 keeps the last
                                        ' angle tried.
                                        If Not Point1.Inside(rangeModel) Then
                                            For index2 = 0 To 7
                                                If checkmodel Then
                                                    movX = CurrentGroup(j).Key.Position.X - (300 * Math.Cos(Angle + index2 * Math.PI * 1 / 4))
                                                    movy = CurrentGroup(j).Key.Position.Y + 300 * Math.Sin(Angle + index2 * Math.PI * 1 / 4)
                                                Else
                                                    movX = CurrentGroup(j).Key.Position.X - (300 * Math.Cos(Angle + index2 * Math.PI * 1 / 4))
                                                    movy = CurrentGroup(j).Key.Position.Y - (300 * Math.Sin(Angle + index2 * Math.PI * 1 / 4))
                                                End If
                                                Point1 = New Point3d(movX, movy, 20)
                                                If Point1.Inside(rangeModel) Then
                                                    Exit For
                                                End If

                                                If checkmodel Then
                                                    movX = CurrentGroup(j).Key.Position.X - (300 * Math.Cos(Angle - index2 * Math.PI * 1 / 4))
                                                    movy = CurrentGroup(j).Key.Position.Y + 300 * Math.Sin(Angle - index2 * Math.PI * 1 / 4)
                                                Else
                                                    movX = CurrentGroup(j).Key.Position.X - (300 * Math.Cos(Angle - index2 * Math.PI * 1 / 4))
                                                    movy = CurrentGroup(j).Key.Position.Y - (300 * Math.Sin(Angle - index2 * Math.PI * 1 / 4))
                                                End If
                                                Point1 = New Point3d(movX, movy, 20)
                                                If Point1.Inside(rangeModel) Then
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        Dim Point2 As New Point3d(CurrentGroup(j).Key.Position.X, CurrentGroup(j).Key.Position.Y, 20)
                                        ' The path runs from the hook end to the block position at
                                        ' Z 20 and then straight up 2270. End bars use 2270, while
                                        ' middle bars use 2810.
                                        Dim Point3 As New Point3d(Point2.X, Point2.Y, Point2.Z + 2270)
                                        Dim points4(2) As Point3d ' Points for the polyline
                                        points4(0) = Point1
                                        points4(1) = Point2
                                        points4(2) = Point3
                                        Dim modelRebar = CreateRebar(points4, CurrentGroup(j).Value)
                                        ' The finished bar is lifted by the cover plus 10, which
                                        ' is 60 in total.
                                        modelRebar.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, offSetModel + 10)))
                                        ' The color follows the bar's position in the row, so bars
                                        ' in the same column share a color across rows.
                                        modelRebar.ColorIndex = j
                                        btr.AppendEntity(modelRebar)
                                        tr.AddNewlyCreatedDBObject(modelRebar, True)
                                    ElseIf j >= 1 AndAlso j < CurrentGroup.Count - 1 Then
                                        Dim Angle2 As Double = Math.PI / 2
                                        Dim movX As Double = 0
                                        Dim movy As Double = 0
                                        If checkmodel Then
                                            movX = CurrentGroup(j).Key.Position.X
                                            movy = CurrentGroup(j).Key.Position.Y + 300 * Math.Sin(Angle2)
                                        Else
                                            movX = CurrentGroup(j).Key.Position.X
                                            movy = CurrentGroup(j).Key.Position.Y - (300 * Math.Sin(Angle2))
                                        End If
                                        Dim Point1 As New Point3d(movX, movy, 20)

                                        If Not Point1.Inside(rangeModel) Then
                                            For index2 = 0 To 7
                                                ' Both rotations are about the block position. The
                                                ' second rotation undoes the first, so each pass
                                                ' tests the straight hook turned by k·45° and then
                                                ' the straight hook again.
                                                Point1 = Point1.TransformBy(Matrix3d.Rotation(index2 * Math.PI * 1 / 4, Vector3d.ZAxis, CurrentGroup(j).Key.Position))
                                                If Point1.Inside(rangeModel) Then
                                                    Exit For
                                                End If
                                                Point1 = Point1.TransformBy(Matrix3d.Rotation(-index2 * Math.PI * 1 / 4, Vector3d.ZAxis, CurrentGroup(j).Key.Position))
                                                If Point1.Inside(rangeModel) Then
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        Dim Point2 As New Point3d(CurrentGroup(j).Key.Position.X, CurrentGroup(j).Key.Position.Y, 20)
                                        Dim Point3 As New Point3d(Point2.X, Point2.Y, Point2.Z + 2810)
                                        Dim points4(2) As Point3d ' Points for the polyline
                                        points4(0) = Point1
                                        points4(1) = Point2
                                        points4(2) = Point3
                                        Dim modelRebar = CreateRebar(points4, CurrentGroup(j).Value)
                                        modelRebar.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, offSetModel + 10)))
                                        modelRebar.ColorIndex = j
                                        btr.AppendEntity(modelRebar)
                                        tr.AddNewlyCreatedDBObject(modelRebar, True)
                                    ElseIf j = CurrentGroup.Count - 1 Then
                                        Dim movX As Double = 0
                                        Dim movy As Double = 0
                                        If checkmodel Then
                                            movX = CurrentGroup(j).Key.Position.X + (300 * Math.Cos(Angle))
                                            movy = CurrentGroup(j).Key.Position.Y + 300 * Math.Sin(Angle)
                                        Else
                                            movX = CurrentGroup(j).Key.Position.X + (300 * Math.Cos(Angle))
                                            movy = CurrentGroup(j).Key.Position.Y - (300 * Math.Sin(Angle))
                                        End If
                                        Dim Point1 As New Point3d(movX, movy, 20)
                                        If Not Point1.Inside(rangeModel) Then
                                            For index2 = 0 To 7
                                                If checkmodel Then
                                                    movX = CurrentGroup(j).Key.Position.X + (300 * Math.Cos(Angle + index2 * Math.PI * 1 / 4))
                                                    movy = CurrentGroup(j).Key.Position.Y + 300 * Math.Sin(Angle + index2 * Math.PI * 1 / 4)
                                                Else
                                                    movX = CurrentGroup(j).Key.Position.X + (300 * Math.Cos(Angle + index2 * Math.PI * 1 / 4))
                                                    movy = CurrentGroup(j).Key.Position.Y - (300 * Math.Sin(Angle + index2 * Math.PI * 1 / 4))
                                                End If
                                                Point1 = New Point3d(movX, movy, 20)
                                                If Point1.Inside(rangeModel) Then
                                                    Exit For
                                                End If
                                                If checkmodel Then
                                                    movX = CurrentGroup(j).Key.Position.X + (300 * Math.Cos(Angle - index2 * Math.PI * 1 / 4))
                                                    movy = CurrentGroup(j).Key.Position.Y + 300 * Math.Sin(Angle - index2 * Math.PI * 1 / 4)
                                                Else
                                                    movX = CurrentGroup(j).Key.Position.X + (300 * Math.Cos(Angle - index2 * Math.PI * 1 / 4))
                                                    movy = CurrentGroup(j).Key.Position.Y - (300 * Math.Sin(Angle - index2 * Math.PI * 1 / 4))
                                                End If
                                                Point1 = New Point3d(movX, movy, 20)
                                                If Point1.Inside(rangeModel) Then
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        Dim Point2 As New Point3d(CurrentGroup(j).Key.Position.X, CurrentGroup(j).Key.Position.Y, 20)
                                        Dim Point3 As New Point3d(Point2.X, Point2.Y, Point2.Z + 2270)
                                        Dim points4(2) As Point3d ' Points for the polyline
                                        points4(0) = Point1
                                        points4(1) = Point2
                                        points4(2) = Point3
                                        Dim modelRebar = CreateRebar(points4, CurrentGroup(j).Value)
                                        modelRebar.TransformBy(Matrix3d.Displacement(New Vector3d(0, 0, offSetModel + 10)))
                                        modelRebar.ColorIndex = j
                                        btr.AppendEntity(modelRebar)
                                        tr.AddNewlyCreatedDBObject(modelRebar, True)
                                    End If
                                Next
                            Next
                        End If
                    End If
                Next

                ' Save the changes
                tr.Commit()
            End Using

        Else
            ' This runs whenever the selection status is not OK, including when the user cancels.
            doc.Editor.WriteMessage(vbLf & "No objects selected.")
        End If

    End Sub
    ''' <summary>
    ''' Sweeps a circle of the given radius along a 3D polyline through the given points. Callers
    ''' pass a Double radius, which is converted to Integer on the call.
    ''' </summary>
    Private Shared Function CreateRebar(ByVal points() As Point3d, radius As Integer) As Solid3d
        Dim polyline As New Polyline3d(Poly3dType.SimplePoly, New Point3dCollection(points), False)
        Dim sweepBuider As New SweepOptionsBuilder
        sweepBuider.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
        ' The start point minus the point 1 unit along the path gives a vector along the first
        ' segment, pointing backward. That vector is the circle's normal, so the profile starts
        ' square to the path.
        Dim tangentNext = polyline.GetPointAtDist(1.0)
        Dim tangent = polyline.StartPoint - tangentNext
        Dim normal As Vector3d = tangent.GetNormal
        Dim cylinder As New Solid3d
        Dim profile As New Circle(polyline.StartPoint, normal, radius)
        cylinder.CreateSweptSolid(profile, polyline, sweepBuider.ToSweepOptions)
        ' The profile and the path are temporary and never added to the database, so they are
        ' disposed once the solid exists.
        profile.Dispose()
        polyline.Dispose()
        ' Color 4 is the default; the command overrides it afterwards, except for the fixed loop
        ' shape.
        cylinder.ColorIndex = 4
        ' The same string is passed as both the application name and the value, so every generated
        ' solid carries one shared marker.
        Xdatas.AddXdata(cylinder, "MIVELIA.MBD.MongDonInfor.3DSOLID", {"MIVELIA.MBD.MongDonInfor.3DSOLID"})
        Return cylinder
    End Function
    ''' <summary>
    ''' Builds one bar from a shared path without changing that path. It copies the path and shifts
    ''' the copy so its end point moves by offset: along −X when isVer is True, or along −Y
    ''' otherwise. For example, an end at (950, 950) with offset 300 and isVer False moves the copy
    ''' to end at (950, 650).
    ''' </summary>
    Private Shared Function CreateRebar(polyline As Polyline3d, offset As Double, isVer As Boolean, radius As Integer) As Solid3d
        Dim cylinder As New Solid3d
        Dim blockFromCharater As New Point2d(polyline.EndPoint.X, polyline.EndPoint.Y)
        Dim cpolyline = CType(polyline.Clone(), Polyline3d)
        Dim MovePoint As Point3d
        If isVer Then
            MovePoint = New Point3d(blockFromCharater.X - offset, blockFromCharater.Y, polyline.EndPoint.Z)
        Else
            MovePoint = New Point3d(blockFromCharater.X, blockFromCharater.Y - offset, polyline.EndPoint.Z)
        End If
        Dim moveVector As Vector3d = MovePoint - cpolyline.EndPoint
        cpolyline.TransformBy(Matrix3d.Displacement(moveVector))
        Dim sweepBuider As New SweepOptionsBuilder
        sweepBuider.Align = SweepOptionsAlignOption.AlignSweepEntityToPath
        ' The profile sits at the moved end, and its normal is the chord from start to end.
        ' AlignSweepEntityToPath lets the sweep re-orient it along the path.
        Dim normal = cpolyline.EndPoint - cpolyline.StartPoint
        Dim profile As New Circle(cpolyline.EndPoint, normal.GetNormal, radius)
        cylinder.CreateSweptSolid(profile, cpolyline, sweepBuider.ToSweepOptions)
        profile.Dispose()
        ' Only the moved copy is disposed; the caller's path stays intact for the next offset.
        cpolyline.Dispose()
        cylinder.ColorIndex = 4
        Xdatas.AddXdata(cylinder, "MIVELIA.MBD.MongDonInfor.3DSOLID", {"MIVELIA.MBD.MongDonInfor.3DSOLID"})
        Return cylinder
    End Function
End Class
End Namespace

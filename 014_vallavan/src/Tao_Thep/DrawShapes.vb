' Converts AutoCAD entities into Excel worksheet shapes. Each drawing point is mapped onto the
' sheet by subtracting xmin, flipping Y against ymax and multiplying by AllScale. Draw chooses by
' entity type: sampled polylines for splines, ellipses and arcs, ovals for circles, straight
' lines, rotated text boxes for text and filled quadrilaterals for solids. Polylines and
' dimensions are exploded and drawn piece by piece through recursive calls, then grouped. Text
' placement relies on ExtractBounds for rotated corner points, and font lookup opens a short
' transaction on the working database to read the text style.
Imports System.Drawing
Imports System.Drawing.Text
Imports System.IO
Imports System.Math

Imports Microsoft.Office

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports cad = Autodesk.AutoCAD
Imports ex = Microsoft.Office.Interop.Excel

Namespace Tao_Thep
Module DrawShapes

    ''' <summary>
    ''' Shared collection used only by ExchangeFont; font files added to it stay loaded, so its
    ''' family list grows with each call.
    ''' </summary>
    Private fontCol As New PrivateFontCollection()

    ''' <summary>
    ''' Returns the Excel shape for ent, or Nothing for a null entity or an unhandled type. The
    ''' sheet position is (X - xmin) * AllScale across and (ymax - Y) * AllScale down. Example: with
    ''' xmin 100, ymax 500 and AllScale 0.5, point (120, 480) lands at (10, 10).
    ''' </summary>
    Public Function Draw(ent As Entity, ws As ex.Worksheet, xmin As Single, ymax As Single, AllScale As Single, WidthMin As Single) As ex.Shape
        Dim shp As ex.Shape
        shp = Nothing

        If ent Is Nothing Then Return Nothing

        Dim x, y, w As Single
        Dim scolor As Color

        ' w stays zero throughout, so every line weight below resolves to WidthMin whenever
        ' WidthMin is positive; scolor likewise stays black.
        w = 0
        scolor = Color.Black

        Dim crv As Curve = Nothing
        Dim spl As Spline = Nothing
        Dim cir As Circle = Nothing
        Dim ln As Line = Nothing
        Dim txt As DBText = Nothing
        Dim sol As Solid = Nothing
        Dim hat As Hatch = Nothing
        Dim pts As Point3dCollection

        If TypeOf ent Is Spline OrElse TypeOf ent Is Ellipse OrElse TypeOf ent Is Arc Then
            crv = TryCast(ent, Curve)
            If crv IsNot Nothing Then
                pts = New Point3dCollection()
                Dim ncor As Double
                ' Default sampling density is ten points per unit of curve parameter; for arcs and
                ' ellipses that parameter is an angle in radians.
                ncor = 10
                spl = TryCast(ent, Spline)
                If spl IsNot Nothing Then
                    ' Splines sample more densely as they get more complex: 4 fit points and 6
                    ' control points give max(20, 18) = 20 samples per parameter unit.
                    ncor = Math.Max(5 * spl.NumFitPoints, 3 * spl.NumControlPoints)
                End If
                pts.Add(crv.StartPoint)
                Dim i As Integer
                Dim ndau As Integer
                Dim ncuoi As Integer
                ' Samples fall on whole multiples of 1/ncor from StartParam up to just below
                ' EndParam, and the end points are added explicitly. Example: an arc from 0 to
                ' 1.5708 with ncor 10 gives ndau 0 and ncuoi 14.708 rounded to 15, so parameters
                ' 0, 0.1 ... 1.5 are sampled.
                ndau = Math.Ceiling(crv.StartParam * ncor)
                ncuoi = crv.EndParam * ncor - 1
                For i = ndau To ncuoi
                    pts.Add(crv.GetPointAtParameter(i / ncor))
                Next
                pts.Add(crv.EndPoint)

                If pts.Count > 1 Then
                    ' One row per point, with column 0 holding the sheet X and column 1 the sheet
                    ' Y, which is the layout AddPolyline takes.
                    Dim arrayPts(pts.Count - 1, 1) As Single
                    Dim k As Integer
                    k = 0
                    For Each vpt As Object In pts
                        Dim pt As Point3d
                        pt = CType(vpt, Point3d)
                        arrayPts(k, 0) = (pt.X - xmin) * AllScale
                        arrayPts(k, 1) = (ymax - pt.Y) * AllScale
                        k += 1
                    Next
                    shp = ws.Shapes.AddPolyline(arrayPts)
                    shp.Line.Weight = Math.Max(WidthMin, w)
                End If

            End If
        Else
            cir = TryCast(ent, Circle)
            If cir IsNot Nothing Then
                Dim radX As Double
                radX = cir.Radius * AllScale
                Dim ptC As Point3d
                ptC = cir.Center
                x = (ptC.X - xmin) * AllScale
                y = (ymax - ptC.Y) * AllScale
                ' The oval's bounding box is centred on the mapped centre with side 2 * radius *
                ' AllScale; fill is hidden so only the outline shows.
                shp = ws.Shapes.AddShape(Core.MsoAutoShapeType.msoShapeOval, x - radX, y - radX, 2 * radX, 2 * radX)
                shp.Fill.Visible = Core.MsoTriState.msoFalse
                shp.Line.Weight = Math.Max(WidthMin, w)
            Else
                ln = TryCast(ent, Line)
                If ln IsNot Nothing Then
                    shp = ws.Shapes.AddLine((ln.StartPoint.X - xmin) * AllScale, (ymax - ln.StartPoint.Y) * AllScale, (ln.EndPoint.X - xmin) * AllScale, (ymax - ln.EndPoint.Y) * AllScale)
                    shp.Line.Weight = Math.Max(WidthMin, w)
                Else
                    ' Polylines are exploded into simple curves and each piece is drawn
                    ' recursively; pieces are gathered by shape name so they can be grouped.
                    If TypeOf ent Is Polyline OrElse TypeOf ent Is Polyline2d OrElse TypeOf ent Is Polyline3d Then
                        Dim lstshp As New List(Of Object)
                        For Each ja As Curve In Ents.Explode(ent)
                            shp = Draw(ja, ws, xmin, ymax, AllScale, WidthMin)
                            If shp IsNot Nothing Then lstshp.Add(shp.Name)
                        Next
                        ' Grouping happens only with two or more pieces; otherwise shp is whatever
                        ' the last recursive call returned.
                        If lstshp.Count > 1 Then shp = ws.Shapes.Range(lstshp.ToArray).Group

                    ElseIf TypeOf ent Is Dimension Then
                        Dim lstshp As New List(Of Object)
                        ' The exploded dimension's objects are taken as a DBText list, and each is
                        ' drawn recursively through the text branch below.
                        For Each jas As DBText In DBObjectCollectionExtensions.ToList(Of DBText)(Ents.Explode(ent), Nothing)
                            shp = Draw(jas, ws, xmin, ymax, AllScale, WidthMin)
                            If shp IsNot Nothing Then lstshp.Add(shp.Name)
                        Next
                        If lstshp.Count > 1 Then shp = ws.Shapes.Range(lstshp.ToArray).Group

                    Else
                        txt = TryCast(ent, DBText)
                        If txt IsNot Nothing Then
                            Dim bnds As Point3dCollection
                            bnds = New Point3dCollection
                            ' bnds receives four rotated corners (baseline start, top-left,
                            ' top-right, baseline end); it stays empty when the text has no
                            ' bounds, and then no shape is made.
                            ExtractBounds(txt, bnds)
                            If bnds.Count > 2 Then
                                Dim wtxt As Double
                                wtxt = 0
                                Dim ang_ As Double
                                ang_ = 0
                                Dim faxt As Double
                                faxt = 0
                                ang_ = txt.Rotation
                                faxt = txt.Height
                                ' The distance between the two top corners is the text's width in
                                ' drawing units, whatever its rotation.
                                wtxt = bnds(2).DistanceTo(bnds(1))
                                ' Box height is the scaled text height times 1.4646; the font size
                                ' itself is set from the plain scaled height further down.
                                faxt = faxt * AllScale * 1.4646
                                ' The left edge is the top-left corner's X; the top edge sits 0.2
                                ' text heights above that corner, and two points are added to the
                                ' width.
                                shp = ws.Shapes.AddTextbox(Core.MsoTextOrientation.msoTextOrientationHorizontal, (bnds(1).X - xmin) * AllScale, (ymax - (bnds(1).Y + 0.2 * txt.Height)) * AllScale, wtxt * AllScale + 2, faxt)
                                Dim txtstring As String
                                ' Empty text falls back to the attribute definition's tag, which
                                ' is the same string ExtractBounds measured, or else to a
                                ' placeholder.
                                If txt.TextString = "" Then
                                    Dim attref As AttributeDefinition
                                    attref = TryCast(txt, AttributeDefinition)
                                    If attref IsNot Nothing Then
                                        txtstring = attref.Tag
                                    Else
                                        txtstring = "Missing textstring"
                                    End If
                                Else
                                    txtstring = txt.TextString
                                End If
                                ' Control codes such as %%d are converted to symbols before the
                                ' text is placed.
                                shp.TextFrame.Characters.Text = Exportings.RemoveWildcard(txtstring)
                                ' Font size is the scaled text height clamped to 1 to 400 points;
                                ' e.g. height 2.5 at AllScale 2 gives 5, and height 0.2 gives 0.4,
                                ' raised to 1.
                                faxt = txt.Height * AllScale
                                If faxt < 1 Then faxt = 1
                                If faxt > 400 Then faxt = 400
                                shp.TextEffect.FontSize = faxt
                                shp.TextFrame2.TextRange.ParagraphFormat.Alignment = Core.MsoParagraphAlignment.msoAlignLeft
                                shp.TextFrame2.VerticalAnchor = Core.MsoVerticalAnchor.msoAnchorMiddle
                                shp.TextFrame2.MarginLeft = 0
                                shp.TextFrame2.MarginRight = 0
                                shp.TextFrame2.MarginTop = 0
                                shp.TextFrame2.MarginBottom = 0
                                shp.TextFrame2.WordWrap = Core.MsoTriState.msoFalse
                                ' AutoCAD rotation is counter-clockwise radians while Excel's is
                                ' clockwise degrees, so PI/2 becomes 270.
                                shp.Rotation = 360 - ang_ * 180 / PI
                                ' Excel rotates about the box centre. These shifts move the box so
                                ' the rotated text's left-middle point returns to where it sat
                                ' before rotation. Example: width 100 at PI/2 moves the box 50
                                ' left and 50 up.
                                shp.IncrementLeft(-0.5 * shp.Width * (1 - Cos(ang_)))
                                shp.IncrementTop(-0.5 * shp.Width * Sin(ang_))
                                shp.Fill.Visible = Core.MsoTriState.msoFalse
                                shp.Line.Visible = Core.MsoTriState.msoFalse
                                ' The text style is opened read-only to find its font file; the
                                ' transaction is committed without changes.
                                Using tr As Autodesk.AutoCAD.DatabaseServices.Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                                    Dim st As TextStyleTableRecord
                                    st = TryCast(tr.GetObject(txt.TextStyleId, OpenMode.ForRead), TextStyleTableRecord)
                                    shp.TextFrame2.TextRange.Font.Fill.ForeColor.RGB = ColorTranslator.ToOle(scolor)

                                    ' The style's file name is looked up in the Windows fonts
                                    ' folder. When that file exists, its family name is read from
                                    ' a throwaway font collection; otherwise Arial is used.
                                    Dim exStyleName = "c:\windows\fonts\" & st.FileName
                                    Dim fFonte As String = "Arial"
                                    If File.Exists(exStyleName) Then
                                        Using styleCol As New PrivateFontCollection()
                                            styleCol.AddFontFile(exStyleName)
                                            fFonte = styleCol.Families(0).Name
                                        End Using
                                    End If
                                    ' Shape-file styles keep the text box's default font rather
                                    ' than the looked-up or Arial name.
                                    If Not st.IsShapeFile Then
                                        shp.TextFrame2.TextRange.Font.Name = fFonte
                                    End If
                                    ' Bold and italic follow the font file name: ARIALBD.TTF
                                    ' contains BD. and turns bold, while ARIALBI.TTF contains both
                                    ' I. and BI. and so turns italic and bold.
                                    If exStyleName.ToUpper.Contains("BD.") OrElse exStyleName.ToUpper.Contains("B.") Then
                                        shp.TextFrame2.TextRange.Font.Bold = Core.MsoTriState.msoTrue
                                    End If

                                    If shp.TextFrame2.TextRange.Text.ToUpper.Contains("%%U") Then
                                        shp.TextFrame2.TextRange.Text = shp.TextFrame2.TextRange.Text.Replace("%%u", "")
                                        shp.TextFrame2.TextRange.Text = shp.TextFrame2.TextRange.Text.Replace("%%U", "")
                                        shp.TextFrame2.TextRange.Font.UnderlineStyle = Core.MsoTextUnderlineType.msoUnderlineSingleLine
                                    End If
                                    If exStyleName.ToUpper.Contains("I.") Then
                                        shp.TextFrame2.TextRange.Font.Italic = Core.MsoTriState.msoTrue
                                    End If
                                    If exStyleName.ToUpper.Contains("BI.") Then
                                        shp.TextFrame2.TextRange.Font.Bold = Core.MsoTriState.msoTrue
                                        shp.TextFrame2.TextRange.Font.Italic = Core.MsoTriState.msoTrue
                                    End If
                                    tr.Commit()
                                End Using
                            End If

                        Else
                            sol = TryCast(ent, Solid)
                            If sol IsNot Nothing Then
                                ' A solid's third and fourth corners are stored crosswise, so k =
                                ' 2 and 3 go to rows 3 and 2, walking the outline as corners 0, 1,
                                ' 3, 2.
                                Dim solPts(3, 1) As Single
                                Dim k As Short
                                k = 0
                                Do While k <= 3
                                    Dim r As Integer = If(k < 2, CInt(k), 5 - k)
                                    solPts(r, 0) = (sol.GetPointAt(k).X - xmin) * AllScale
                                    solPts(r, 1) = (ymax - sol.GetPointAt(k).Y) * AllScale
                                    k += 1
                                Loop
                                shp = ws.Shapes.AddPolyline(solPts)
                                ' Solids are filled with scolor and drawn without an outline.
                                shp.Fill.ForeColor.RGB = ColorTranslator.ToOle(scolor)
                                shp.Fill.Visible = True
                                shp.Line.Visible = False
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Every returned shape, groups included, gets the outline colour.
        If shp IsNot Nothing Then
            shp.Line.ForeColor.RGB = ColorTranslator.ToOle(scolor)
        End If
        Return shp
    End Function

    ''' <summary>
    ''' Returns a font file's family name, or Arial when the file is missing. It reads Families(0)
    ''' of the shared fontCol, which keeps every file added before.
    ''' </summary>
    Private Function ExchangeFont(ByVal font As String) As String

        Dim fFont As String = "Arial"

        If File.Exists(font) Then
            fontCol.AddFontFile(font)
            fFont = fontCol.Families(0).Name
        End If

        Return fFont

    End Function

    ''' <summary>
    ''' Finds the text's four corners by measuring an unrotated copy at the origin. Corners (0,0),
    ''' (0,maxY), (maxX,maxY) and (maxX,0) are rotated by the text's rotation and placed on the
    ''' plane through its position and normal. pts is only appended to, and gets nothing when either
    ''' bounds are missing.
    ''' </summary>
    Private Sub ExtractBounds(ByVal txt As DBText, ByRef pts As Point3dCollection)
        If txt.Bounds IsNot Nothing Then
            Dim pt As DBText
            ' A temporary DBText at the origin with a Z normal gives bounds whose MaxPoint is the
            ' far corner measured from the origin, free of the original's rotation and location.
            pt = New DBText()
            pt.Normal = Vector3d.ZAxis
            pt.Position = Point3d.Origin
            pt.TextString = txt.TextString
            If txt.TextString = "" Then
                Dim attref As AttributeDefinition
                attref = TryCast(txt, AttributeDefinition)
                If attref IsNot Nothing Then pt.TextString = attref.Tag
            End If
            pt.TextStyleId = txt.TextStyleId
            pt.LineWeight = txt.LineWeight
            pt.Thickness = pt.Thickness
            pt.HorizontalMode = txt.HorizontalMode
            pt.VerticalMode = txt.VerticalMode
            pt.WidthFactor = txt.WidthFactor
            pt.Height = txt.Height
            pt.IsMirroredInX = pt.IsMirroredInX
            pt.IsMirroredInY = pt.IsMirroredInY
            pt.Oblique = txt.Oblique
            If pt.Bounds IsNot Nothing Then
                Dim max_ As Point3d
                max_ = pt.Bounds.Value.MaxPoint
                Dim pts2d() As Point2d = {Point2d.Origin, New Point2d(0, max_.Y), New Point2d(max_.X, max_.Y), New Point2d(max_.X, 0)}
                Dim plane_ As Plane
                plane_ = New Plane(txt.Position, txt.Normal)
                For Each pt2d As Point2d In pts2d
                    pts.Add(plane_.EvaluatePoint(pt2d.RotateBy(txt.Rotation, Point2d.Origin)))
                Next
            End If
            ' The copy is never added to a database, so it is disposed here.
            pt.Dispose()
        End If
    End Sub
End Module
End Namespace

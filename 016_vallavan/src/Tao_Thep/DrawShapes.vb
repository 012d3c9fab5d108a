' Converts AutoCAD entities into shapes on an Excel worksheet so a drawing can be reproduced
' there. Every point is mapped by subtracting xmin, flipping Y against ymax (Excel's top edge
' grows downward) and multiplying by AllScale. Draw dispatches on the entity type. Curves become
' sampled polylines, circles become ovals and lines become lines. Polylines and dimensions are
' exploded and their pieces drawn recursively, then grouped. Text becomes a borderless textbox
' positioned from the corners that ExtractBounds computes.
Imports System.Drawing.Text
Imports System.Math
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Microsoft.Office.Core
Imports vallavan.Tao_Thep
Imports Shape = Microsoft.Office.Interop.Excel.Shape

Namespace Tao_Thep
Module DrawShapes
    Private fontCol As New PrivateFontCollection()
    ''' <summary>
    ''' Returns the created shape, or Nothing when the entity is Nothing or of an unhandled type.
    ''' For example, with xmin=0, ymax=100 and AllScale=2, the point (10,30) lands at (20,140) on
    ''' the sheet.
    ''' </summary>
    Public Function Draw(ByVal ent As Entity, ByVal ws As Microsoft.Office.Interop.Excel.Worksheet, xmin As Single, ymax As Single, AllScale As Single, WidthMin As Single) As Shape
        Dim shp As Shape = Nothing
        If ent Is Nothing Then Return Nothing
        Dim dx As Single
        Dim dy As Single
        Dim lwt As Single = 0.0
        Dim clr As System.Drawing.Color = System.Drawing.Color.Black
        Dim crv As Curve = Nothing
        Dim spl As Spline = Nothing
        Dim cr As Circle = Nothing
        Dim ln As Line = Nothing
        Dim txt As DBText = Nothing
        Dim sld As Solid = Nothing
        Dim hth As Hatch = Nothing
        If TypeOf ent Is Spline OrElse TypeOf ent Is Ellipse OrElse TypeOf ent Is Arc Then
            crv = TryCast(ent, Curve)
            If crv IsNot Nothing Then

                Dim pts As New Point3dCollection
                ' szPoly is the number of samples per unit of curve parameter. It is 10 for arcs
                ' and ellipses; for splines it is the larger of 5 per fit point and 3 per control
                ' point, so 4 fit points and 6 control points give max(20,18)=20.
                Dim szPoly = 10.0
                spl = TryCast(ent, Spline)
                If spl IsNot Nothing Then
                    szPoly = Max(5 * spl.NumFitPoints, 3 * spl.NumControlPoints)
                End If

                pts.Add(crv.StartPoint)
                ' Samples run over the integer steps whose parameter falls inside [StartParam,
                ' EndParam). For an arc from 0 to π/2 with szPoly 10, n1=0 and n2=round(14.71)=15,
                ' so parameters 0.0 to 1.5 are taken, with the exact start and end points added
                ' around them.
                Dim n1 = CInt(Math.Ceiling(crv.StartParam * szPoly))
                Dim n2 = CInt(Math.Round(crv.EndParam * szPoly - 1))
                For n = n1 To n2
                    pts.Add(crv.GetPointAtParameter((n / szPoly)))
                Next
                pts.Add(crv.EndPoint)
                ' AddPolyline takes an N×2 array of Single coordinates in sheet units.
                If pts.Count > 1 Then
                    Dim vals(pts.Count - 1, 1) As Single
                    Dim i As Integer = 0
                    For Each pt As Point3d In pts
                        vals(i, 0) = CSng((pt.X - xmin) * AllScale)
                        vals(i, 1) = CSng((ymax - pt.Y) * AllScale)
                        i += 1
                    Next
                    shp = ws.Shapes.AddPolyline(vals)
                    ' lwt is 0 here, so the weight comes from WidthMin.
                    shp.Line.Weight = Max(WidthMin, lwt)
                End If
            End If
        ElseIf TypeOf ent Is Circle Then
            cr = TryCast(ent, Circle)
            If cr IsNot Nothing Then
                Dim radius As Double = cr.Radius * AllScale
                dx = CSng(cr.Center.X - xmin) * AllScale
                dy = CSng(ymax - cr.Center.Y) * AllScale

                ' AddShape needs the bounding box, so the scaled centre is shifted by the radius
                ' to get the top-left corner, and the box is 2·radius wide and high.
                shp = ws.Shapes.AddShape(Microsoft.Office.Core.MsoAutoShapeType.msoShapeOval, CSng(dx - radius), CSng(dy - radius), CSng(2 * radius), CSng(2 * radius))
                shp.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                shp.Line.Weight = Max(WidthMin, lwt)
            End If
        ElseIf TypeOf ent Is Line Then
            ln = TryCast(ent, Line)
            If ln IsNot Nothing Then
                shp = ws.Shapes.AddLine((CSng(ln.StartPoint.X) - xmin) * AllScale, (ymax - CSng(ln.StartPoint.Y)) * AllScale, (CSng(ln.EndPoint.X) - xmin) * AllScale, (ymax - CSng(ln.EndPoint.Y)) * AllScale)
                shp.Line.Weight = Max(WidthMin, lwt)
            End If
        ElseIf TypeOf ent Is Polyline OrElse TypeOf ent Is Polyline2d OrElse TypeOf ent Is Polyline3d Then
            Dim lstent As New List(Of Object)
            ' Each exploded segment goes back through Draw, so arcs inside a polyline are sampled
            ' as curves and straight segments become lines.
            For Each cr1 As Curve In Ents.Explode(ent)
                shp = Draw(cr1, ws, xmin, ymax, AllScale, WidthMin)
                If shp IsNot Nothing Then
                    lstent.Add(shp.Name)
                End If
            Next
            ' Grouping needs at least two shapes. With one piece or none, the last recursive
            ' result is returned as it is.
            If lstent.Count > 1 Then
                shp = ws.Shapes.Range(lstent.ToArray).Group
            End If
        ElseIf TypeOf ent Is Dimension Then

            Dim lstent As New List(Of Object)
            ' Only the items that ToList(Of DBText) yields from the exploded dimension are drawn,
            ' each through the text branch.
            For Each cr1 As DBText In Ents.Explode(ent).ToList(Of DBText)(Nothing)
                shp = Draw(cr1, ws, xmin, ymax, AllScale, WidthMin)
                If shp IsNot Nothing Then
                    lstent.Add(shp.Name)
                End If
            Next
            If lstent.Count > 1 Then
                shp = ws.Shapes.Range(lstent.ToArray).Group
            End If
        Else

            txt = TryCast(ent, DBText)
            If txt IsNot Nothing Then
                Dim pts As New Point3dCollection
                ExtractBounds(txt, pts)
                ' ExtractBounds adds four corners or nothing. When it adds nothing, no textbox is
                ' created and Nothing is returned.
                If pts.Count > 2 Then
                    Dim w1 As Double = 0
                    Dim angle1 As Double = 0
                    Dim h1 As Double = 0
                    angle1 = txt.Rotation
                    h1 = txt.Height
                    ' pts(1) and pts(2) are the upper-left and upper-right corners, so their
                    ' distance is the unrotated text width.
                    w1 = pts(2).DistanceTo(pts(1))
                    h1 = (h1 * AllScale) * 1.4646
                    ' The box is placed at the upper-left corner, raised by 0.2 of the text
                    ' height. It is made 2 units wider than the text and 1.4646 times the scaled
                    ' height, so the glyphs fit with no margins.
                    shp = ws.Shapes.AddTextbox(1, CSng((pts(1).X - xmin) * AllScale), CSng((ymax - (pts(1).Y + 0.2 * txt.Height)) * AllScale), CSng(w1 * AllScale + 2), CSng(h1))
                    Dim text As String = txt.TextString
                    ' Empty text falls back to an attribute definition's tag, or else to a
                    ' placeholder string.
                    If text = "" Then
                        Dim atdef As AttributeDefinition = TryCast(txt, AttributeDefinition)
                        If atdef IsNot Nothing Then
                            text = atdef.Tag
                        Else
                            text = "Missing textstring"
                        End If
                    Else
                        text = txt.TextString
                    End If

                    shp.TextFrame.Characters(System.Type.Missing, System.Type.Missing).Text = Exportings.RemoveWildcard(text)

                    h1 = txt.Height * AllScale
                    ' Font size is the scaled text height clamped to 1..400.
                    If h1 < 1 Then h1 = 1
                    If h1 > 400 Then h1 = 400
                    shp.TextEffect.FontSize = h1

                    shp.TextFrame2.TextRange.ParagraphFormat.Alignment = MsoParagraphAlignment.msoAlignLeft

                    shp.TextFrame2.VerticalAnchor = MsoVerticalAnchor.msoAnchorMiddle
                    shp.TextFrame2.MarginLeft = 0
                    shp.TextFrame2.MarginRight = 0
                    shp.TextFrame2.MarginTop = 0
                    shp.TextFrame2.MarginBottom = 0
                    shp.TextFrame2.WordWrap = MsoTriState.msoFalse

                    ' AutoCAD rotation is counter-clockwise in radians, while shape rotation is
                    ' clockwise in degrees, so π/2 becomes 270.
                    shp.Rotation = 360.0# - (angle1 * 180 / 3.141592653589793)
                    ' This shift moves the rotated box back toward the text's insertion corner. At
                    ' an angle of π/2 with a width of 40, the box moves 20 left and 20 up.
                    shp.IncrementLeft(-0.5 * shp.Width * (1 - Cos(angle1)))
                    shp.IncrementTop(-0.5 * shp.Width * Sin(angle1))

                    shp.Fill.Visible = MsoTriState.msoFalse
                    shp.Line.Visible = MsoTriState.msoFalse

                    Using tr As Transaction = HostApplicationServices.WorkingDatabase.TransactionManager.StartTransaction()
                        ' The text style record is opened read-only to find its font file. The
                        ' transaction is committed after the font and format settings are applied.
                        Dim st As TextStyleTableRecord = TryCast(tr.GetObject(txt.TextStyleId, OpenMode.ForRead), TextStyleTableRecord)
                        shp.TextFrame2.TextRange.Font.Fill.ForeColor.RGB = ColorTranslator.ToOle(clr)
                        Dim font As String = "c:\windows\fonts\" & st.FileName
                        Dim myFont As String = "Arial"
                        ' When the style's file exists in the Windows fonts folder, its family
                        ' name is read from the file; otherwise Arial is used. Shape-file styles
                        ' keep the textbox's default font.
                        If IO.File.Exists(font) Then
                            Using oneFont As New PrivateFontCollection()
                                oneFont.AddFontFile(font)
                                myFont = oneFont.Families(0).Name
                            End Using
                        End If

                        If Not st.IsShapeFile Then
                            shp.TextFrame2.TextRange.Font.Name = myFont
                        End If
                        ' Bold and italic are inferred from the uppercased font path containing
                        ' "BD.", "B.", "I." or "BI.".
                        If font.ToUpper.Contains("BD.") OrElse font.ToUpper.Contains("B.") Then
                            shp.TextFrame2.TextRange.Font.Bold = MsoTriState.msoTrue
                        End If
                        ' The %%U code is stripped from the text in either case and replaced by
                        ' real underlining.
                        If shp.TextFrame2.TextRange.Text.ToUpper.Contains("%%U") Then
                            shp.TextFrame2.TextRange.Text = shp.TextFrame2.TextRange.Text.Replace("%%u", "")
                            shp.TextFrame2.TextRange.Text = shp.TextFrame2.TextRange.Text.Replace("%%U", "")
                            shp.TextFrame2.TextRange.Font.UnderlineStyle = MsoTextUnderlineType.msoUnderlineSingleLine
                        End If
                        If font.ToUpper.Contains("I.") Then
                            shp.TextFrame2.TextRange.Font.Italic = MsoTriState.msoTrue
                        End If
                        If font.ToUpper.Contains("BI.") Then
                            shp.TextFrame2.TextRange.Font.Bold = MsoTriState.msoTrue
                            shp.TextFrame2.TextRange.Font.Italic = MsoTriState.msoTrue
                        End If
                        tr.Commit()
                    End Using

                End If
            Else
                sld = TryCast(ent, Solid)
                If sld IsNot Nothing Then
                    Dim pts(3, 1) As Single
                    For n As Short = 0 To 3
                        ' A Solid stores its corners in zig-zag order. Mapping n to 0,1,3,2 swaps
                        ' the last two so the polygon follows the outline.
                        Dim r As Integer = If(n < 2, CInt(n), 5 - n)
                        pts(r, 0) = CSng((sld.GetPointAt(n).X - xmin) * AllScale)
                        pts(r, 1) = CSng((ymax - sld.GetPointAt(n).Y) * AllScale)
                    Next
                    shp = ws.Shapes.AddPolyline(pts)
                    shp.Fill.ForeColor.RGB = ColorTranslator.ToOle(clr)
                    shp.Fill.Visible = Microsoft.Office.Core.MsoTriState.msoTrue
                    shp.Line.Visible = Microsoft.Office.Core.MsoTriState.msoFalse
                End If
            End If
        End If
        If shp IsNot Nothing Then
            ' clr is black, and it is applied to the outline of every created shape.
            shp.Line.ForeColor.RGB = ColorTranslator.ToOle(clr)
        End If
        Return shp
    End Function
    ''' <summary>
    ''' Returns the family name of the font file at the given path, or Arial when the file does not
    ''' exist.
    ''' </summary>
    Private Function ExchangeFont(ByVal font As String) As String
        Dim myFont = "Arial"
        If IO.File.Exists(font) Then
            Using oneFont As New PrivateFontCollection()
                oneFont.AddFontFile(font)
                myFont = oneFont.Families(0).Name
            End Using
        End If
        Return myFont
    End Function
    ''' <summary>
    ''' Adds to pts the four corners of the text's box, in the text's own plane and rotation. It
    ''' adds nothing when either the text or its measuring copy has no bounds.
    ''' </summary>
    Private Sub ExtractBounds(txt As DBText, ByRef pts As Point3dCollection)
        If txt.Bounds.HasValue = False Then Exit Sub
        ' An unrotated copy at the origin on the XY plane is measured, so its MaxPoint gives the
        ' plain width and height.
        Dim txt0 As New DBText
        txt0.Normal = Vector3d.ZAxis
        txt0.Position = Point3d.Origin
        txt0.TextString = txt.TextString
        If txt.TextString = "" Then
            Dim atdef As AttributeDefinition = TryCast(txt, AttributeDefinition)
            If atdef IsNot Nothing Then txt0.TextString = atdef.Tag
        End If
        txt0.TextStyleId = txt.TextStyleId
        txt0.LineWeight = txt.LineWeight
        txt0.Thickness = txt0.Thickness
        txt0.HorizontalMode = txt.HorizontalMode
        txt0.VerticalMode = txt.VerticalMode
        txt0.WidthFactor = txt.WidthFactor
        txt0.Height = txt.Height
        txt0.IsMirroredInX = txt0.IsMirroredInX
        txt0.IsMirroredInY = txt0.IsMirroredInY
        txt0.Oblique = txt.Oblique
        If txt0.Bounds.HasValue = False Then txt0.Dispose() : Exit Sub

        Dim pmax As Point3d = txt0.Bounds.Value.MaxPoint
        ' The corners are built in order: origin, upper-left, upper-right, lower-right. Draw
        ' relies on indexes 1 and 2 being the top edge.
        Dim pts0() As Point2d = {Point2d.Origin, New Point2d(0, pmax.Y), New Point2d(pmax.X, pmax.Y), New Point2d(pmax.X, 0)}
        Dim pl As New Plane(txt.Position, txt.Normal)
        For Each pt0 As Point2d In pts0
            ' Each corner is rotated by the text rotation about the origin, then mapped onto the
            ' plane through the text position with the text normal.
            pts.Add(pl.EvaluatePoint(pt0.RotateBy(txt.Rotation, Point2d.Origin)))
        Next
        txt0.Dispose()
    End Sub
End Module
End Namespace

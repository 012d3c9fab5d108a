' Builds a three-column table in the current space that lists, for each layer, the total area of
' the selected arcs, circles, polylines and hatches. Execute first groups the selection by layer,
' giving each layer one field expression. It then asks for the table's top-left corner and draws
' the grid, the header and one row per layer through AppEnt, MkGridLn, MkMidTxt and MkLeftTxt, all
' in a single transaction. The area cells hold AutoCAD field codes, not computed numbers, so their
' values appear only when AutoCAD evaluates the fields, which is why a REGEN is queued after the
' commit.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports System.Globalization
Public Class Cmd_TKAF
    <CommandMethod("TKAF_VALLAVAN")>
    Public Sub Execute()
        Dim doc As Autodesk.AutoCAD.ApplicationServices.Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' ── Chon doi tuong ────────────────────────────────────────────────────────
        Dim filter As New SelectionFilter(New TypedValue() {
        New TypedValue(CInt(DxfCode.Start), "ARC,CIRCLE,POLYLINE,LWPOLYLINE,HATCH")
    })
        ' The filter matches entity type names under DXF group code 0, so only the five listed
        ' types can be picked; a cancelled prompt ends the command before any transaction starts.
        Dim selRes As PromptSelectionResult = ed.GetSelection(filter)
        If selRes.Status <> PromptStatus.OK Then Return

        ' ── Thu thap theo Layer ───────────────────────────────────────────────────
        Dim layerMap As New Dictionary(Of String, (Linetype As String, Color As Integer, Expr As String))

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For Each oid As ObjectId In selRes.Value.GetObjectIds()
                ' Entities are only read here; nothing in the drawing is changed until the table
                ' is appended.
                Dim ent = TryCast(tr.GetObject(oid, OpenMode.ForRead), Entity)
                If ent Is Nothing Then Continue For

                Dim layerName = ent.Layer
                Dim linetypeName = ent.Linetype
                Dim colorIndex = ent.ColorIndex

                ' Expr: AcObjProp Object cua HATCH / ARC / CIRCLE / POLYLINE deu co .Area
                Dim objId As Long = oid.OldId
                ' OldId is the numeric ObjectId value that the _ObjId field code refers to; an
                ' entity with id 123 adds the term +%<\AcObjProp Object(%<\_ObjId 123>%).Area>%.
                Dim expr As String = $"+%<\AcObjProp Object(%<\_ObjId {objId}>%).Area>%"

                ' The first entity met on a layer fixes that row's linetype and colour, and later
                ' ones only append their term; the '(0' prefix starts a sum that the row text
                ' closes later with ')'.
                If layerMap.ContainsKey(layerName) Then
                    Dim old = layerMap(layerName)
                    layerMap(layerName) = (old.Linetype, old.Color, old.Expr & expr)
                Else
                    layerMap(layerName) = (linetypeName, colorIndex, "%<\AcExpr (0" & expr)
                End If
            Next
            ' Nothing has been appended yet, so this commit just ends the transaction.
            If layerMap.Count = 0 Then tr.Commit() : Return
            ' ── Sap xep theo ten lop ──────────────────────────────────────────────────
            Dim sortedLayers = layerMap.OrderBy(Function(kvp) kvp.Key).ToList()

            ' ── Diem goc ─────────────────────────────────────────────────────────────
            Dim optPt As New PromptPointOptions(vbLf & "Pick diem dat (goc trai tren): ")
            ' The picked point becomes the table's top-left corner; cancelling here leaves the
            ' drawing unchanged.
            Dim ptRes As PromptPointResult = ed.GetPoint(optPt)
            If ptRes.Status <> PromptStatus.OK Then tr.Commit() : Return

            Dim ucs As CoordinateSystem3d = ed.CurrentUserCoordinateSystem.CoordinateSystem3d
            Dim xDir As Vector3d = ucs.Xaxis
            Dim yDir As Vector3d = ucs.Yaxis
            Dim zDir As Vector3d = ucs.Zaxis
            ' The angle from the WCS X axis to the UCS X axis is measured about the UCS Z axis, so
            ' every text runs along the UCS.
            Dim rotation As Double = Vector3d.XAxis.GetAngleTo(xDir, zDir)

            Dim db_textStyle As ObjectId = db.Textstyle
            Dim btr As BlockTableRecord =
            TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

            ' ── Kich thuoc ────────────────────────────────────────────────────────────
            Dim W1 As Double = 4000    ' cot STT
            ' With these widths the column edges fall at 0, 4000, 20000 and 36000 along xDir.
            Dim W2 As Double = 16000   ' cot ten layer
            Dim W3 As Double = 16000   ' cot dien tich
            Dim H_row As Double = 3000
            Dim textHt As Double = 1000

            Dim totalW As Double = W1 + W2 + W3
            ' Invariant formatting always yields '0.00000100' with a dot; the factor turns square
            ' millimetres into square metres when one drawing unit is a millimetre.
            Dim conv_str = 0.000001.ToString("F8", CultureInfo.InvariantCulture)
            ' ── Luoi bang ────────────────────────────────────────────────────────────
            Dim origin As Point3d = ptRes.Value
            ' n counts the header plus one row per layer, and the loop draws n+1 horizontal lines:
            ' with 3 layers n=4, and lines fall 0, 3000 … 12000 below the origin.
            Dim n As Integer = sortedLayers.Count + 1

            For row As Integer = 0 To n
                Dim yPos As Point3d = origin - yDir * (row * H_row)
                AppEnt(btr, tr, MkGridLn(yPos, yPos + xDir * totalW))
            Next

            For Each xOff As Double In {0, W1, W1 + W2, totalW}
                Dim xPos As Point3d = origin + xDir * xOff
                ' The vertical lines span n*H_row, so they must use the same n as the horizontal
                ' lines.
                AppEnt(btr, tr, MkGridLn(xPos, xPos - yDir * (n * H_row)))
            Next

            ' ── Header ───────────────────────────────────────────────────────────────
            Dim hdr As Point3d = origin - yDir * (H_row * 0.5)
            ' Header cells are centred half a row below the origin, in colour 7 on layer 0 like
            ' the grid.
            AppEnt(btr, tr, MkMidTxt("STT", hdr + xDir * (W1 * 0.5), textHt, rotation, db_textStyle, zDir, 7, "0"))
            AppEnt(btr, tr, MkMidTxt("Ten layer", hdr + xDir * (W1 + W2 * 0.5), textHt, rotation, db_textStyle, zDir, 7, "0"))
            AppEnt(btr, tr, MkMidTxt("S (m2)", hdr + xDir * (W1 + W2 + W3 * 0.5), textHt, rotation, db_textStyle, zDir, 7, "0"))

            ' ── Data rows ────────────────────────────────────────────────────────────
            Dim rowNum As Integer = 1
            ' Data row k is centred (k+0.5)*H_row below the origin, just under the header, with
            ' rows in sorted layer order.
            For Each kvp In sortedLayers
                Dim layerName As String = kvp.Key
                Dim linetypeName As String = kvp.Value.Linetype
                Dim colorIndex As Integer = kvp.Value.Color
                Dim expr As String = kvp.Value.Expr

                Dim yC As Point3d = origin - yDir * ((rowNum + 0.5) * H_row)

                AppEnt(btr, tr, MkMidTxt(rowNum.ToString(), yC + xDir * (W1 * 0.5), textHt, rotation, db_textStyle, zDir, colorIndex, layerName))

                ' A sample stroke from W1+1000 to W1+5000 shows the layer's linetype and colour,
                ' and the name starts at W1+6500 to clear it.
                Dim sampleLine = New Line(yC + xDir * (W1 + 1000), yC + xDir * (W1 + 5000))
                sampleLine.Layer = layerName
                sampleLine.Linetype = linetypeName
                sampleLine.ColorIndex = colorIndex
                AppEnt(btr, tr, sampleLine)
                AppEnt(btr, tr, MkLeftTxt(layerName, yC + xDir * (W1 + 6500), textHt, rotation, db_textStyle, zDir, colorIndex, layerName))

                ' Closes the sum and scales it, producing text like 'S=%<\AcExpr
                ' (0+…Area>%)*0.00000100 \f "%lu2%pr3">% m2'; {3} interpolates to the precision
                ' digit of the field format, and 'S=' and ' m2' stay outside the field.
                Dim areaStr As String = $"S={expr})*{conv_str} \f ""%lu2%pr{3}"">% m2"
                AppEnt(btr, tr, MkLeftTxt(areaStr, yC + xDir * (W1 + W2 + 1000), textHt, rotation, db_textStyle, zDir, colorIndex, layerName))

                rowNum += 1
            Next
            tr.Commit()
        End Using
        ' The queued REGEN runs after the command returns, so the new field texts get evaluated
        ' and displayed.
        doc.SendStringToExecute("REGEN" & vbCr, True, False, False)
        Autodesk.AutoCAD.ApplicationServices.Core.Application.UpdateScreen()
    End Sub
    ''' <summary>
    ''' Every created entity passes through here, which requires btr to be open for write and
    ''' registers the entity with tr so the commit saves it.
    ''' </summary>
    Private Sub AppEnt(btr As BlockTableRecord, tr As Transaction, ent As Entity)
        btr.AppendEntity(ent)
        tr.AddNewlyCreatedDBObject(ent, True)
    End Sub
    ''' <summary>
    ''' Grid lines are pinned to colour 7 and layer 0, whatever the current layer is.
    ''' </summary>
    Private Function MkGridLn(s As Point3d, e_ As Point3d) As Entity
        Dim ln = New Line(s, e_)
        ln.ColorIndex = 7 : ln.Layer = "0" : Return ln
    End Function
    Private Function MkMidTxt(s As String, pt As Point3d, ht As Double,
                          rot As Double, tsId As ObjectId, zDir As Vector3d, co As Integer, la As String) As DBText
        ' Centre/middle is a non-default justification, so AutoCAD places the text by
        ' AlignmentPoint, and the origin given as Position does not decide where it appears.
        Dim t = New DBText()
        t.Layer = la : t.ColorIndex = co : t.TextString = s : t.Height = ht
        t.Rotation = rot : t.TextStyleId = tsId : t.HorizontalMode = TextHorizontalMode.TextCenter
        t.VerticalMode = TextVerticalMode.TextVerticalMid : t.Normal = zDir
        t.Position = Point3d.Origin : t.AlignmentPoint = pt
        Return t
    End Function

    Private Function MkLeftTxt(s As String, pt As Point3d, ht As Double,
                           rot As Double, tsId As ObjectId, zDir As Vector3d, co As Integer, la As String) As DBText
        ' Left/middle justification makes the text start at pt and extend along the UCS X
        ' direction, centred vertically on the row.
        Dim t = New DBText()
        t.Layer = la : t.ColorIndex = co : t.TextString = s : t.Height = ht
        t.Rotation = rot : t.TextStyleId = tsId : t.HorizontalMode = TextHorizontalMode.TextLeft
        t.VerticalMode = TextVerticalMode.TextVerticalMid : t.Normal = zDir
        t.Position = Point3d.Origin : t.AlignmentPoint = pt
        Return t
    End Function
End Class

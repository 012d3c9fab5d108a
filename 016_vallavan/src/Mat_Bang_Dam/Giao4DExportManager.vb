' Exports selected scaffold and formwork solids and blocks from the active AutoCAD drawing as one
' self-contained HTML page that replays their erection in 3D. The command gathers entities tagged
' by XData or by a 3D_ layer, measures each one's size and plan rotation, and sorts it into one of
' nine type keys. It then converts millimetres to metres relative to the lowest corner of the
' tagged selection. The records are grouped by type in the rank order of ScaffoldTypeOrder,
' written by hand into a compact JSON array, and substituted into the page template from
' GenerateGiao4DHtml, where a Three.js script turns each group into timed assembly steps.
Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_Bang_Dam
''' <summary>
''' The four lookup tables below share the same nine type keys that ClassifyByLayer and
''' ClassifyByBlockName return. ScaffoldTypeOrder, declared first, ranks them 0 to 8, and that rank
''' becomes the playback order in the viewer, from base jacks up to side formwork. A new type key
''' needs an entry in every table, a branch in a classifier, and matching stat ids in the page
''' template, because the page only shows counters for the nine keys it lists itself.
''' </summary>
Public Class Giao4DExportManager

    ' ======================================================================
    ' vallaVan Giáo 4D BIM — Xuất mô hình 3D Giáo chống thi công dạng Three.js
    ' ======================================================================

    Private Shared ReadOnly ScaffoldTypeOrder As New Dictionary(Of String, Integer) From {
        {"base_jack", 0}, {"column", 1}, {"brace", 2}, {"u_head", 3},
        {"purlin_main", 4}, {"purlin_sub", 5}, {"formwork_slab", 6},
        {"formwork_bot", 7}, {"formwork_side", 8}
    }
    ''' <summary>
    ''' Hex colors go into the JSON unescaped and colour the meshes and Gantt bars in the page. The
    ''' page's legend repeats these same values as literal markup, so a colour changed here must
    ''' also be changed in the template for the legend to keep matching.
    ''' </summary>
    Private Shared ReadOnly ScaffoldTypeColors As New Dictionary(Of String, String) From {
        {"base_jack", "#FFD700"}, {"column", "#A0A0A0"}, {"brace", "#4FC3F7"}, {"u_head", "#FF8C00"},
        {"purlin_main", "#4CAF50"}, {"purlin_sub", "#8BC34A"}, {"formwork_slab", "#D4A574"},
        {"formwork_bot", "#C49664"}, {"formwork_side", "#8B7355"}
    }
    ''' <summary>
    ''' Vietnamese display names are used both for the command-line summary and as the phase label
    ''' in the JSON. A key missing here falls back to the raw key on the command line but to "Khác"
    ''' in the page.
    ''' </summary>
    Private Shared ReadOnly ScaffoldTypeLabels As New Dictionary(Of String, String) From {
        {"base_jack", "Chân kích"}, {"column", "Cột chống"}, {"brace", "Giằng ngang"}, {"u_head", "Bát U-Head"},
        {"purlin_main", "Xà gồ chính"}, {"purlin_sub", "Xà gồ phụ"}, {"formwork_slab", "Ván sàn"},
        {"formwork_bot", "Ván đáy dầm"}, {"formwork_side", "Ván thành dầm"}
    }
    ''' <summary>
    ''' These emoji are shown beside each phase label in the page and pass through EscapeJs before
    ''' entering the JSON. The column entry appends U+FE0F so the character is drawn in emoji style
    ''' rather than as a plain text glyph.
    ''' </summary>
    Private Shared ReadOnly ScaffoldTypeIcons As New Dictionary(Of String, String) From {
        {"base_jack", "🔩"}, {"column", "🏛" & ChrW(&HFE0F)}, {"brace", "🔗"}, {"u_head", "🔧"},
        {"purlin_main", "📏"}, {"purlin_sub", "📐"}, {"formwork_slab", "🪵"},
        {"formwork_bot", "📋"}, {"formwork_side", "📐"}
    }

    ''' <summary>
    ''' This is the AutoCAD command entry point; it only forwards to the shared implementation, so
    ''' other code can start the same export without an instance.
    ''' </summary>
    <CommandMethod("GIAO4D_VALLAVAN")>
    Public Sub RunExportGiao4D()
        ExportGiao4D()
    End Sub

    ''' <summary>
    ''' Runs the whole export in one pass: prompt for a selection, ask for a target file, read
    ''' geometry inside one read-only transaction, then build the JSON and write the page. A
    ''' cancelled prompt or dialog returns before anything is read or written. Inside the Try, any
    ''' exception is reported on the command line with its stack trace instead of escaping to
    ''' AutoCAD.
    ''' </summary>
    Public Shared Sub ExportGiao4D()
        ' Works on whichever document is active when the command runs; doc.Name later supplies the
        ' project title shown in the page.
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' ---- Bước 1: Yêu cầu chọn đối tượng Giáo 3D ----
        Dim filter(3) As TypedValue
        ' The <or ... or> operator pair groups the two entity-type tests, so the selection accepts
        ' an entity that is either a 3DSOLID or an INSERT (block reference). The editor filters
        ' out every other type before this code sees the ids.
        filter(0) = New TypedValue(DxfCode.Operator, "<or")
        filter(1) = New TypedValue(DxfCode.Start, "3DSOLID")
        filter(2) = New TypedValue(DxfCode.Start, "INSERT")
        filter(3) = New TypedValue(DxfCode.Operator, "or>")
        Dim selOpts As New PromptSelectionOptions()
        selOpts.MessageForAdding = vbLf & ">> Quét chọn mô hình Giáo 3D (3D Solid + Block): "
        Dim selRes = ed.GetSelection(selOpts, New SelectionFilter(filter))
        ' Cancel, an empty pick or any other non-OK status ends the command silently.
        If selRes.Status <> PromptStatus.OK Then Return

        ' ---- Bước 2: Hộp thoại lưu file ----
        Dim saveFileDialog As New Microsoft.Win32.SaveFileDialog()
        ' The filter and default name steer the user toward an .html file; the chosen path is used
        ' as given and is overwritten if it already exists.
        saveFileDialog.Filter = "HTML 3D Viewer (*.html)|*.html"
        saveFileDialog.Title = "Xuất mô hình Giáo 4D BIM (vallaVan)"
        saveFileDialog.FileName = "vallaVan_Giao4D_Viewer.html"
        ' ShowDialog returns a nullable Boolean, and an explicit False (cancel) stops the command
        ' here.
        If saveFileDialog.ShowDialog() <> True Then Return

        ed.WriteMessage(vbLf & ">> Đang phân tích mô hình Giáo 3D...")

        Try
            ' Holds one record per accepted entity, in selection order, with sizes and positions
            ' already in metres; it feeds both the grouping and the JSON.
            Dim meshList As New List(Of ScaffoldMeshData)()

            ' The ids are walked twice: first to find the common origin, then to build the
            ' records, because every centre is expressed relative to that origin.
            Dim selObjs = selRes.Value.GetObjectIds()
            ' These are running minima of the world extents; starting at Double.MaxValue lets any
            ' real coordinate replace them.
            Dim minX As Double = Double.MaxValue, minY As Double = Double.MaxValue, minZ As Double = Double.MaxValue
            Dim groupedByType As List(Of IGrouping(Of String, ScaffoldMeshData))

            ' One transaction serves both passes and the dynamic-block lookup; it is only read
            ' from, so committing at the end just closes it.
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                ' Bước 2a: Tìm Minimum Bounding Box toàn bộ
                For Each id As ObjectId In selObjs
                    Dim ent As Entity = TryCast(tr.GetObject(id, OpenMode.ForRead), Entity)
                    ' Entities without computable extents are skipped first so GeometricExtents is
                    ' never called on them; the XData or layer test then rejects objects that are
                    ' not scaffold parts.
                    If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                    If Not HasGiaoXData(ent) Then Continue For

                    ' Only the minimum corners matter here, so the scene starts near the page's
                    ' origin. The origin covers every tagged entity, including ones that later get
                    ' no type and are dropped from the export.
                    Dim b = ent.GeometricExtents
                    If b.MinPoint.X < minX Then minX = b.MinPoint.X
                    If b.MinPoint.Y < minY Then minY = b.MinPoint.Y
                    If b.MinPoint.Z < minZ Then minZ = b.MinPoint.Z
                Next
                ' If no entity passed the tests, the minima are still Double.MaxValue; resetting
                ' them to zero keeps later subtraction finite. In that case the second pass adds
                ' nothing either, and the empty-list message follows.
                If minX = Double.MaxValue Then minX = 0
                If minY = Double.MaxValue Then minY = 0
                If minZ = Double.MaxValue Then minZ = 0

                ' Bước 2b: Trích xuất mesh data
                For Each elId As ObjectId In selObjs
                    ' The second pass repeats the same two acceptance tests, so it considers
                    ' exactly the entities that were measured for the origin.
                    Dim ent As Entity = TryCast(tr.GetObject(elId, OpenMode.ForRead), Entity)
                    If ent Is Nothing OrElse Not ent.Bounds.HasValue Then Continue For
                    If Not HasGiaoXData(ent) Then Continue For

                    ' These world-aligned extents serve two purposes: their centre gives the
                    ' position, and their size is kept as the dimensions when the rotation-removal
                    ' steps below fail or do not apply.
                    Dim bnd = ent.GeometricExtents
                    Dim minPt As Point3d = bnd.MinPoint
                    Dim maxPt As Point3d = bnd.MaxPoint
                    Dim dx As Double = maxPt.X - minPt.X
                    Dim dy As Double = maxPt.Y - minPt.Y
                    Dim dz As Double = maxPt.Z - minPt.Z
                    ' Plan rotation in radians about the drawing Z axis. It stays 0 for entities
                    ' that are neither blocks nor solids. The page turns each part about its
                    ' vertical axis by the negated value.
                    Dim rotZ As Double = 0.0

                    ' Nếu là BlockReference, thử tách Rotation để đưa về 0 mm, sau đó bắt BB gốc
                    If TypeOf ent Is BlockReference Then
                        ' For a block, the stored Rotation is used as is. A temporary reference
                        ' with the same position and scale but zero rotation is then measured, so
                        ' that dx, dy and dz are the block's own size rather than the larger box
                        ' around its rotated outline. Example: a 3000 x 50 mm block turned 90° has
                        ' world extents 50 x 3000, but the unrotated copy gives dx=3000, dy=50,
                        ' and rotZ=π/2 tells the page to turn it back.
                        Dim br As BlockReference = CType(ent, BlockReference)
                        rotZ = br.Rotation
                        Try
                            ' The temporary reference is never added to the database and exists
                            ' only for its extents. If anything throws, the empty Catch leaves the
                            ' world-aligned sizes in place while the block's rotation is kept.
                            Dim b0 As New BlockReference(br.Position, br.BlockTableRecord) With {
                                .ScaleFactors = br.ScaleFactors, .Rotation = 0.0
                            }
                            Dim bbOrg As Extents3d = b0.GeometricExtents
                            dx = bbOrg.MaxPoint.X - bbOrg.MinPoint.X
                            dy = bbOrg.MaxPoint.Y - bbOrg.MinPoint.Y
                            dz = bbOrg.MaxPoint.Z - bbOrg.MinPoint.Z
                            b0.Dispose()
                        Catch
                        End Try
                    ElseIf TypeOf ent Is Solid3d Then
                        ' Tìm trục dài xoay Angle và clone bỏ xoay để lấy 3D Biên Norlazo BỌC GỌN (Oriented Bounding Box)
                        Dim s3d As Solid3d = CType(ent, Solid3d)
                        ' A solid has no stored rotation, so one is derived from its principal
                        ' axes of inertia. The axis with the smallest vertical component is taken
                        ' as the one lying most nearly in plan, and its heading becomes rotZ. Any
                        ' failure keeps the world-aligned sizes and a rotation of 0.
                        Try
                            Dim mp = s3d.MassProperties
                            Dim axX As Vector3d = mp.PrincipalAxes(0)
                            Dim axY As Vector3d = mp.PrincipalAxes(1)
                            Dim axZ As Vector3d = mp.PrincipalAxes(2)

                            Dim selectedAx As Vector3d = axX
                            ' Strict < means ties keep the earlier axis. For a bar whose
                            ' cross-section also has a horizontal axis, two axes can both have Z
                            ' near 0; whichever comes first in PrincipalAxes is then chosen. That
                            ' choice can swap dx and dy but leaves Max(dx, dy) unchanged.
                            If Math.Abs(axY.Z) < Math.Abs(selectedAx.Z) Then selectedAx = axY
                            If Math.Abs(axZ.Z) < Math.Abs(selectedAx.Z) Then selectedAx = axZ

                            ' Atan2 returns a value in (-π, π]. Adding π to negative values folds
                            ' opposite directions of the same axis together, since an axis has no
                            ' preferred sign. Example: (0,-1,0) gives -π/2, which folds to π/2,
                            ' the same as (0,1,0).
                            rotZ = Math.Atan2(selectedAx.Y, selectedAx.X)
                            If rotZ < 0 Then rotZ += Math.PI

                            ' A clone is rotated by -rotZ about the centroid so the chosen axis
                            ' lines up with X, and its extents then give the oriented size.
                            ' Example: a 6000 x 100 x 100 mm bar at 30° has world extents of about
                            ' 5246 x 3087 mm, but after the back-rotation dx ≈ 6000 and dy ≈ 100.
                            ' The selected solid itself is not transformed.
                            Dim sClone As Solid3d = CType(s3d.Clone(), Solid3d)
                            sClone.TransformBy(Matrix3d.Rotation(-rotZ, Vector3d.ZAxis, mp.Centroid))

                            Dim oBnd As Extents3d = sClone.GeometricExtents
                            dx = oBnd.MaxPoint.X - oBnd.MinPoint.X
                            dy = oBnd.MaxPoint.Y - oBnd.MinPoint.Y
                            dz = oBnd.MaxPoint.Z - oBnd.MinPoint.Z
                            sClone.Dispose()
                        Catch
                        End Try
                    End If

                    ' Classify type
                    Dim layerUp As String = ent.Layer.ToUpper()
                    ' The layer name is tried first, upper-cased so the keyword match ignores
                    ' case. The block name is consulted only when the layer yields no type.
                    Dim typeKey As String = ClassifyByLayer(layerUp)

                    If String.IsNullOrEmpty(typeKey) AndAlso TypeOf ent Is BlockReference Then
                        Dim br As BlockReference = CType(ent, BlockReference)
                        Dim bName As String = br.Name.ToUpper()
                        ' For a dynamic block, the reference's own Name can be an anonymous
                        ' variant name, so the name of the dynamic definition record is read
                        ' instead.
                        If br.IsDynamicBlock Then
                            Dim btr = DirectCast(tr.GetObject(br.DynamicBlockTableRecord, OpenMode.ForRead), BlockTableRecord)
                            bName = btr.Name.ToUpper()
                        End If
                        ' Block-name classification can only yield base_jack, column, brace,
                        ' u_head or a purlin key; formwork types come from layer names alone.
                        typeKey = ClassifyByBlockName(bName)
                    End If


                    ' Entities that passed the XData/layer test but match no type are dropped here
                    ' without a message, although they still shaped the origin found in the first
                    ' pass.
                    If String.IsNullOrEmpty(typeKey) Then Continue For

                    ' Tạo mesh data
                    Dim md As New ScaffoldMeshData()
                    md.TypeKey = typeKey
                    ' The handle string identifies the record in memory but is not written into
                    ' the JSON.
                    md.ElementName = elId.Handle.ToString()
                    ' Convert to meters
                    md.WidthX = dx * 0.001
                    md.WidthY = dy * 0.001
                    md.HeightZ = dz * 0.001

                    ' The shape code picks the geometry in the page. Braces, purlins and formwork
                    ' keep an empty Shape and are drawn as boxes.
                    Select Case typeKey
                        Case "base_jack"
                            md.Shape = "base"
                        Case "u_head"
                            md.Shape = "uhead"
                        Case "column"
                            md.Shape = "cyl"
                        Case "brace"
                            md.Shape = ""
                            ' Length is the larger plan extent and ignores dz; a 3000 x 48 mm bar
                            ' gives 3.0 m. An inclined member is therefore measured by its
                            ' horizontal run, and the page sums these values into its
                            ' metres-of-bar counters.
                            md.Length = Math.Max(dx, dy) * 0.001
                        Case "purlin_main", "purlin_sub"
                            md.Length = Math.Max(dx, dy) * 0.001
                            ' Default shape is box
                        Case "formwork_slab", "formwork_bot", "formwork_side"
                            ' Area is the plan footprint dx·dy, converted from mm² to m² by 1e-6,
                            ' whatever dz is; a 1200 x 600 mm panel gives 0.72 m². Only the
                            ' formwork types set Area, and only braces and purlins set Length.
                            md.Area = (dx * dy) * 0.000001
                    End Select

                    ' Takes the centre of the world-aligned box, shifts it by the common origin,
                    ' and converts it to metres. Example: a centre at (5000, 2000, 1500) mm with
                    ' origin (1000, 0, 0) gives cx=4, cy=2, cz=1.5.
                    Dim cx As Double = ((minPt.X + maxPt.X) / 2.0 - minX) * 0.001
                    Dim cz As Double = ((minPt.Z + maxPt.Z) / 2.0 - minZ) * 0.001
                    Dim cy As Double = ((minPt.Y + maxPt.Y) / 2.0 - minY) * 0.001

                    md.CenterX = cx
                    ' Drawing Z (up) is stored as CenterY and drawing Y as CenterZ because the
                    ' page's Three.js scene treats Y as up; the ground plane, grid and orbit
                    ' camera rely on that. With the example above, the part lands at (4, 1.5, 2)
                    ' in the page.
                    md.CenterY = cz
                    md.CenterZ = cy
                    md.RotZ = rotZ

                    meshList.Add(md)
                Next

                tr.Commit()
            End Using

            ' This is reached when nothing passed the tag test or every tagged entity was
            ' unclassifiable; no file is written in that case.
            If meshList.Count = 0 Then
                ed.WriteMessage(vbLf & "[!] Không tìm thấy đối tượng Giáo 3D hợp lệ (cần XData VALLAVAN_3D_GIAO).")
                Return
            End If

            ' ---- Bước 3: Group by type ----
            groupedByType = meshList.GroupBy(Function(m) m.TypeKey) _
                .OrderBy(Function(g) If(ScaffoldTypeOrder.ContainsKey(g.Key), ScaffoldTypeOrder(g.Key), 99)) _
                .ToList()

            ' The groups above are ordered by their ScaffoldTypeOrder rank, with 99 for an
            ' unlisted key so it sorts last. OrderBy is stable, so records keep selection order
            ' inside a group until the page re-sorts them by position.
            ed.WriteMessage(vbLf & "═══════════════════════════════════════════════════")
            For Each g In groupedByType
                Dim label As String = If(ScaffoldTypeLabels.ContainsKey(g.Key), ScaffoldTypeLabels(g.Key), g.Key)
                ed.WriteMessage(vbLf & $"  {label}: {g.Count()} cái")
            Next

            ' Build phases JSON for JS
            Dim sbPhases As New StringBuilder()
            ' Builds a JSON array with one object per type group. phaseIdx serves both as the
            ' comma guard and as the phase number, and it ends equal to the group count.
            sbPhases.Append("[")
            Dim phaseIdx As Integer = 0
            For Each grp In groupedByType
                If phaseIdx > 0 Then sbPhases.Append(",")
                ' The fallback colour, label and icon cover keys missing from the tables, so an
                ' extra type key still yields complete JSON.
                Dim clr = If(ScaffoldTypeColors.ContainsKey(grp.Key), ScaffoldTypeColors(grp.Key), "#B0B0B0")
                Dim lbl = If(ScaffoldTypeLabels.ContainsKey(grp.Key), ScaffoldTypeLabels(grp.Key), "Khác")
                Dim ico = If(ScaffoldTypeIcons.ContainsKey(grp.Key), ScaffoldTypeIcons(grp.Key), "📦")

                sbPhases.Append("{")
                sbPhases.Append($"""phase"":{phaseIdx},")
                ' String values pass through EscapeJs so a quote or backslash cannot break the
                ' JSON; the colour and the numbers are built here and inserted raw.
                sbPhases.Append($"""type"":""{EscapeJs(grp.Key)}"",")
                sbPhases.Append($"""label"":""{EscapeJs(lbl)}"",")
                sbPhases.Append($"""icon"":""{EscapeJs(ico)}"",")
                sbPhases.Append($"""color"":""{clr}"",")
                ' The page adds count straight into its element totals and per-type counts,
                ' separately from the meshes array.
                sbPhases.Append($"""count"":{grp.Count()},")
                sbPhases.Append($"""meshes"":[")

                Dim meshIdx As Integer = 0
                For Each mesh In grp
                    If meshIdx > 0 Then sbPhases.Append(",")
                    ' The invariant culture forces a '.' decimal separator; under a locale that
                    ' writes 0,5 the output would not be valid JSON numbers.
                    Dim invar = Globalization.CultureInfo.InvariantCulture
                    ' Rounding to four decimals keeps 0.1 mm resolution in metres while shortening
                    ' the text.
                    Dim sX = Math.Round(mesh.CenterX, 4).ToString(invar)
                    Dim sY = Math.Round(mesh.CenterY, 4).ToString(invar)
                    Dim sZ = Math.Round(mesh.CenterZ, 4).ToString(invar)
                    ' The page relies on this key mapping: w is the drawing X size, h the vertical
                    ' Z size and l the drawing Y size, matching the Y/Z swap of the centre.
                    Dim sW = Math.Round(mesh.WidthX, 4).ToString(invar)
                    Dim sH = Math.Round(mesh.HeightZ, 4).ToString(invar)
                    Dim sL = Math.Round(mesh.WidthY, 4).ToString(invar)
                    Dim sLen = Math.Round(mesh.Length, 4).ToString(invar)
                    Dim sArea = Math.Round(mesh.Area, 4).ToString(invar)
                    Dim sR = Math.Round(mesh.RotZ, 4).ToString(invar)
                    ' Maps the shape code to the page's codes: cyl becomes c, base and uhead stay
                    ' as they are, and anything else, including an empty or unset Shape, becomes
                    ' b, which the page draws as a box.
                    Dim shp = If(mesh.Shape = "cyl", "c", If(mesh.Shape = "base", "base", If(mesh.Shape = "uhead", "uhead", "b")))

                    ' Dùng mini format để giảm data json kích thước
                    sbPhases.Append($"{{""x"":{sX},""y"":{sY},""z"":{sZ},""w"":{sW},""h"":{sH},""l"":{sL},""len"":{sLen},""area"":{sArea},""r"":{sR},""s"":""{shp}""}}")
                    meshIdx += 1
                Next

                sbPhases.Append("]}")
                phaseIdx += 1
            Next
            sbPhases.Append("]")

            ' The drawing's file name without its extension becomes the title and header text of
            ' the page.
            Dim projName = Path.GetFileNameWithoutExtension(doc.Name)
            ' At this point phaseIdx equals the number of type groups written.
            Dim htmlContent = GenerateGiao4DHtml(sbPhases.ToString(), phaseIdx, projName)

            ' UTF-8 carries the Vietnamese labels and emoji and matches the page's own charset
            ' meta tag; an existing file at the path is replaced.
            IO.File.WriteAllText(saveFileDialog.FileName, htmlContent, System.Text.Encoding.UTF8)

            ed.WriteMessage(vbLf & "═══════════════════════════════════════════════════")
            ed.WriteMessage(vbLf & "ĐÃ XUẤT GIÁO 4D VIEWER THÀNH CÔNG:")
            ed.WriteMessage(vbLf & $"- {meshList.Count} phần tử giáo chống")
            ed.WriteMessage(vbLf & $"- {phaseIdx} giai đoạn lắp dựng")
            ed.WriteMessage(vbLf & $"Tệp: {saveFileDialog.FileName}")
            ed.WriteMessage(vbLf & "═══════════════════════════════════════════════════")

            If IO.File.Exists(saveFileDialog.FileName) Then
                ' The file is checked before the shared helper is asked to run explorer.exe with
                ' /select. That opens the containing folder with the new page highlighted, and the
                ' path is quoted so spaces survive.
                mdl_vallavan_chung.OpenShell("explorer.exe", $"/select,""{saveFileDialog.FileName}""")
            End If

        Catch ex As System.Exception
            ' Any failure after the dialog ends here, including a write error. The transaction, if
            ' still open, is disposed by Using without a commit, and nothing was written to the
            ' drawing.
            ed.WriteMessage(vbLf & "[Lỗi Export Giáo 4D]: " & ex.Message & vbLf & ex.StackTrace)
        End Try
    End Sub

    ' ======================================================================
    ' Giáo chống: kiểm tra công ngữ qua XData hoặc tên Layer chứa giáo 
    ' ======================================================================
    Private Shared Function HasGiaoXData(ent As Entity) As Boolean
        ' An entity is accepted if it carries the application's XData tag or, failing that, if its
        ' layer name starts with 3D_ and contains one of the scaffold keywords. The XData array
        ' interleaves application names with their values, so every entry is scanned, not only the
        ' first.
        Dim rb = ent.XData
        If rb IsNot Nothing Then
            For Each tv In rb.AsArray()
                ' Group code 1001 holds a registered application name. Only an exact,
                ' case-sensitive match on "VALLAVAN_3D_GIAO" counts.
                If tv.TypeCode = 1001 AndAlso tv.Value.ToString() = "VALLAVAN_3D_GIAO" Then
                    Return True
                End If
            Next
        End If

        ' The layer test ignores case through ToUpper. Example: "3d_Xago_Chinh" becomes
        ' "3D_XAGO_CHINH", starts with 3D_ and contains XAGO, so it passes; "COT_CHONG" without
        ' the prefix does not.
        Dim layerUp As String = ent.Layer.ToUpper()
        ' Hỗ trợ fallback nhện diện layer mắc chống
        If layerUp.StartsWith("3D_") Then
            If layerUp.Contains("VAN_") OrElse layerUp.Contains("XAGO") OrElse layerUp.Contains("COT_CHONG") _
               OrElse layerUp.Contains("GIANG") OrElse layerUp.Contains("KICH") OrElse layerUp.Contains("BAT_KICH") Then
                Return True
            End If
        End If
        ' Anything else, including a 3D_ layer without these keywords, is excluded from both
        ' passes of the export.
        Return False
    End Function

    ' ======================================================================
    ' Phân loại giáo chống bằng tên Layer
    ' ======================================================================
    Private Shared Function ClassifyByLayer(layerName As String) As String
        ' Expects an upper-cased name and returns the first matching key in this fixed order, or
        ' an empty string, which tells the caller to try the block name. The order settles
        ' overlaps: a layer containing both GIANG and BAT_KICH is a brace. A layer such as 3D_XAGO
        ' or 3D_KICH passes HasGiaoXData but matches nothing here.
        If layerName.Contains("CHAN_KICH") Then Return "base_jack"
        If layerName.Contains("COT_CHONG") Then Return "column"
        If layerName.Contains("GIANG") Then Return "brace"
        If layerName.Contains("BAT_KICH") Then Return "u_head"
        If layerName.Contains("XAGO_CHINH") Then Return "purlin_main"
        If layerName.Contains("XAGO_PHU") Then Return "purlin_sub"
        If layerName.Contains("VAN_SAN") Then Return "formwork_slab"
        If layerName.Contains("VAN_DAY") Then Return "formwork_bot"
        If layerName.Contains("VAN_THANH") Then Return "formwork_side"
        Return ""
    End Function

    ' ======================================================================
    ' Phân loại theo tên Block runtime (Fallback)
    ' ======================================================================
    Private Shared Function ClassifyByBlockName(bName As String) As String
        ' Expects an upper-cased name, and earlier checks win. For example, a name containing both
        ' COT_ and XAGO becomes column. An empty result means no type, and the caller skips the
        ' entity.
        If bName.Contains("BASE_JACK") Then Return "base_jack"
        If bName.Contains("COT_") Then Return "column"
        If bName.Contains("GIANG_") Then Return "brace"
        If bName.Contains("U_JACK") OrElse bName.Contains("BAT_U") OrElse bName.Contains("DIA_NEM") Then Return "u_head"
        If bName.Contains("XAGO") Then
            ' Among purlins, a main marker (_C_ or CHINH) is tested before a secondary one (_P_ or
            ' PHU), and a purlin with neither defaults to main. Examples: XAGO_C_100 gives
            ' purlin_main, XAGO_P_50 gives purlin_sub, and XAGO_HOP gives purlin_main.
            If bName.Contains("_C_") OrElse bName.Contains("CHINH") Then Return "purlin_main"
            If bName.Contains("_P_") OrElse bName.Contains("PHU") Then Return "purlin_sub"
            Return "purlin_main"
        End If
        Return ""
    End Function

    Private Shared Function EscapeJs(s As String) As String
        If String.IsNullOrEmpty(s) Then Return ""
        ' Backslashes are escaped before quotes, so the backslashes added for quotes are not
        ' doubled again; line breaks are removed rather than escaped. For example, a\b"c becomes
        ' a\\b\"c, and null or empty input returns an empty string.
        Return s.Replace("\", "\\").Replace("""", "\""").Replace(vbLf, "").Replace(vbCr, "")
    End Function

    ' ======================================================================
    ' Generate HTML for GIÀN GIÁO 4D
    ' ======================================================================
    Private Shared Function GenerateGiao4DHtml(phasesJson As String, totalPhases As Integer, projectName As String) As String
        ' The template is one VB multi-line literal, so every double quote inside it is doubled.
        ' On load, the script sizes the ground, grid and orbit camera from the bounds of all
        ' meshes. buildDisplayPhases then splits each type group into the batch counts chosen in
        ' the settings panel, sorted by x+z so assembly sweeps diagonally across the plan, and
        ' gives each batch a wireframe step followed by a solid step. setPhase(p) shows the first
        ' p steps, and the newest solid fades in from 0.15 opacity.
        Dim html = "<!DOCTYPE html>
<html lang=""vi"">
<head>
<meta charset=""UTF-8"">
<meta name=""viewport"" content=""width=device-width, initial-scale=1.0"">
<title>vallaVan Giáo 4D — ___PROJECT_NAME___</title>
<style>
* { margin:0; padding:0; box-sizing:border-box; }
body { font-family: 'Segoe UI', system-ui, sans-serif; background: #0f1923; color: #e0e0e0; overflow: hidden; height: 100vh; }
#canvas-container { width: 100%; height: 100vh; position: relative; }
canvas { display: block; }

#controls {
    position: fixed; bottom: 0; left: 0; right: 0;
    background: linear-gradient(transparent, rgba(15,25,35,0.97) 30%);
    padding: 24px 24px 16px; z-index: 10;
}
#timeline-row { display: flex; align-items: center; gap: 10px; margin-bottom: 8px; }
#timeline {
    flex: 1; height: 6px; -webkit-appearance: none; appearance: none;
    background: rgba(255,255,255,0.15); border-radius: 3px; outline: none; cursor: pointer;
}
#timeline::-webkit-slider-thumb {
    -webkit-appearance: none; width: 18px; height: 18px; border-radius: 50%;
    background: #FFD700; cursor: pointer; box-shadow: 0 0 10px rgba(255,215,0,0.5);
}
.btn {
    width: 36px; height: 36px; border: none; border-radius: 50%;
    background: rgba(255,255,255,0.12); color: #fff; font-size: 14px;
    cursor: pointer; display: flex; align-items: center; justify-content: center;
    transition: all 0.2s; flex-shrink: 0;
}
.btn:hover { background: rgba(255,215,0,0.3); }
.btn.active { background: #FFD700; color: #0f1923; }
#info-row { display: flex; gap: 16px; align-items: center; flex-wrap: wrap; }
#phase-label { font-size: 16px; font-weight: 600; color: #FFD700; }
#phase-info { font-size: 13px; opacity: 0.8; }
#progress { font-size: 12px; opacity: 0.5; }
#speed-label { font-size: 11px; opacity: 0.5; min-width: 24px; text-align: center; }

#header {
    position: fixed; top: 0; left: 0; right: 0;
    background: linear-gradient(rgba(15,25,35,0.92), transparent);
    padding: 14px 20px; z-index: 10; display: flex; align-items: center; gap: 14px;
}
#logo { font-size: 20px; font-weight: 700; color: #FFD700; }
#project-name { font-size: 13px; opacity: 0.6; }

#legend {
    position: fixed; top: 60px; right: 16px; z-index: 10;
    background: rgba(15,25,45,0.88); border-radius: 10px;
    padding: 12px 14px; font-size: 11px; backdrop-filter: blur(10px);
    border: 1px solid rgba(255,255,255,0.08);
}
.legend-item { display: flex; align-items: center; gap: 6px; margin: 3px 0; }
.legend-dot { width: 10px; height: 10px; border-radius: 2px; }
.legend-wire { width: 10px; height: 10px; border: 1.5px dashed; border-radius: 2px; background: transparent; }

#stats {
    position: fixed; top: 60px; left: 16px; z-index: 10;
    background: rgba(15,25,45,0.88); border-radius: 10px;
    padding: 14px 16px; font-size: 12px; backdrop-filter: blur(10px);
    border: 1px solid rgba(255,255,255,0.08); min-width: 220px;
    max-height: calc(100vh - 140px); overflow-y: auto;
}
#stats::-webkit-scrollbar { width: 4px; }
#stats::-webkit-scrollbar-thumb { background: rgba(255,255,255,0.2); border-radius: 2px; }

.stat-row { display: flex; justify-content: space-between; margin: 4px 0; }
.stat-label { opacity: 0.6; }
.stat-val { font-weight: 600; color: #FFD700; }
#progress-bar-wrap {
    height: 4px; background: rgba(255,255,255,0.1); border-radius: 2px; margin-top: 8px; margin-bottom: 8px;
}
#progress-bar {
    height: 100%; background: linear-gradient(90deg, #FFD700, #FFA000); border-radius: 2px;
    transition: width 0.5s ease; width: 0%;
}
.stat-group-title {
    margin-top: 10px; font-weight: 700; opacity: 0.8; font-size: 11px; text-transform: uppercase;
    border-bottom: 1px solid rgba(255,255,255,0.1); padding-bottom: 3px; margin-bottom: 4px; color: #FFD700;
}

#gantt-container {
    position: fixed; bottom: 84px; left: 24px; right: 24px; height: 28px;
    background: rgba(15,25,45,0.8); border-radius: 4px; display: flex;
    overflow-x: auto; overflow-y: hidden; z-index: 10;
    border: 1px solid rgba(255,255,255,0.1); backdrop-filter: blur(5px);
}
.gantt-bar {
    flex: 1; min-width: 3px; height: 100%; border-right: 1px solid rgba(0,0,0,0.4);
    cursor: pointer; opacity: 0.3; transition: opacity 0.2s;
}
.gantt-bar:hover { opacity: 0.8 !important; }
.gantt-bar.active { opacity: 1; border-bottom: 3px solid #fff; box-shadow: 0 0 8px inset rgba(255,255,255,0.3); }

#settings-panel {
    position: fixed; top: 50%; left: 50%; transform: translate(-50%, -50%);
    background: rgba(15, 25, 45, 0.96); border-radius: 16px;
    padding: 24px 28px; z-index: 100; min-width: 340px;
    backdrop-filter: blur(20px); border: 1px solid rgba(255,215,0,0.2);
    box-shadow: 0 20px 60px rgba(0,0,0,0.5); display: none;
}
#settings-panel.show { display: block; }
#settings-overlay {
    position: fixed; inset: 0; background: rgba(0,0,0,0.5); z-index: 99; display: none;
}
#settings-overlay.show { display: block; }
.settings-title { font-size: 16px; font-weight: 700; color: #FFD700; margin-bottom: 16px; }
.setting-row {
    display: flex; align-items: center; justify-content: space-between;
    padding: 8px 0; border-bottom: 1px solid rgba(255,255,255,0.06);
}
.setting-row:last-child { border-bottom: none; }
.setting-label { font-size: 13px; display: flex; align-items: center; gap: 8px; }
.setting-icon { font-size: 16px; }
.batch-select {
    background: rgba(255,255,255,0.1); border: 1px solid rgba(255,255,255,0.15);
    color: #fff; padding: 4px 10px; border-radius: 6px; font-size: 13px;
    cursor: pointer; outline: none;
}
.batch-select:focus { border-color: #FFD700; }
.settings-btn {
    width: 100%; padding: 10px; margin-top: 16px; border: none;
    background: linear-gradient(135deg, #FFD700, #FFA000); color: #0f1923;
    font-weight: 700; font-size: 14px; border-radius: 8px; cursor: pointer;
    transition: transform 0.1s;
}
.settings-btn:hover { transform: scale(1.02); }
.settings-btn:active { transform: scale(0.98); }
</style>
</head>
<body>

<div id=""header"">
    <div id=""logo"">🏗️ vallaVan Giáo 4D</div>
    <div id=""project-name"">___PROJECT_NAME___</div>
</div>

<div id=""stats"">
    <div class=""stat-row""><span class=""stat-label"">📦 Phần tử</span><span class=""stat-val"" id=""st-count"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">🔄 Giai đoạn</span><span class=""stat-val"" id=""st-phase"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">📐 Tiến độ</span><span class=""stat-val"" id=""st-pct"">0%</span></div>
    <div id=""progress-bar-wrap""><div id=""progress-bar""></div></div>

    <div class=""stat-group-title"">🔩 Chân kích</div>
    <div class=""stat-row""><span class=""stat-label"">Số lượng</span><span class=""stat-val"" id=""st-base_jack"">0 / 0</span></div>

    <div class=""stat-group-title"">🏛️ Cột chống</div>
    <div class=""stat-row""><span class=""stat-label"">Số lượng</span><span class=""stat-val"" id=""st-column"">0 / 0</span></div>

    <div class=""stat-group-title"">🔗 Giằng ngang</div>
    <div class=""stat-row""><span class=""stat-label"">Số thanh</span><span class=""stat-val"" id=""st-brace"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">Mét dài</span><span class=""stat-val"" id=""st-brace-len"">0 / 0 m</span></div>

    <div class=""stat-group-title"">🔧 Bát U-Head</div>
    <div class=""stat-row""><span class=""stat-label"">Số lượng</span><span class=""stat-val"" id=""st-u_head"">0 / 0</span></div>

    <div class=""stat-group-title"">📏 Xà gồ chính</div>
    <div class=""stat-row""><span class=""stat-label"">Số thanh</span><span class=""stat-val"" id=""st-purlin_main"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">Mét dài</span><span class=""stat-val"" id=""st-purlin_main-len"">0 / 0 m</span></div>

    <div class=""stat-group-title"">📐 Xà gồ phụ</div>
    <div class=""stat-row""><span class=""stat-label"">Số thanh</span><span class=""stat-val"" id=""st-purlin_sub"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">Mét dài</span><span class=""stat-val"" id=""st-purlin_sub-len"">0 / 0 m</span></div>

    <div class=""stat-group-title"">🪵 Ván sàn</div>
    <div class=""stat-row""><span class=""stat-label"">Số tấm</span><span class=""stat-val"" id=""st-formwork_slab"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">Diện tích</span><span class=""stat-val"" id=""st-formwork_slab-area"">0 / 0 m²</span></div>

    <div class=""stat-group-title"">📋 Ván đáy dầm</div>
    <div class=""stat-row""><span class=""stat-label"">Số tấm</span><span class=""stat-val"" id=""st-formwork_bot"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">Diện tích</span><span class=""stat-val"" id=""st-formwork_bot-area"">0 / 0 m²</span></div>

    <div class=""stat-group-title"">📐 Ván thành dầm</div>
    <div class=""stat-row""><span class=""stat-label"">Số tấm</span><span class=""stat-val"" id=""st-formwork_side"">0 / 0</span></div>
    <div class=""stat-row""><span class=""stat-label"">Diện tích</span><span class=""stat-val"" id=""st-formwork_side-area"">0 / 0 m²</span></div>
</div>

<div id=""legend"">
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#FFD700""></div> Chân kích</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#A0A0A0""></div> Cột chống</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#4FC3F7""></div> Giằng ngang</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#FF8C00""></div> Bát U-Head</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#4CAF50""></div> Xà gồ chính</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#8BC34A""></div> Xà gồ phụ</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#D4A574""></div> Ván sàn</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#C49664""></div> Ván đáy dầm</div>
    <div class=""legend-item""><div class=""legend-dot"" style=""background:#8B7355""></div> Ván thành dầm</div>
</div>

<div id=""canvas-container""></div>

<div id=""settings-overlay"" onclick=""toggleSettings()""></div>
<div id=""settings-panel"">
    <div class=""settings-title"">⚙️ Thiết lập phân đợt lắp dựng</div>
    <div class=""setting-row"">
        <span class=""setting-label""><span class=""setting-icon"">🔩</span> Chân kích + Cột</span>
        <select class=""batch-select"" id=""batch-col""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>
    </div>
    <div class=""setting-row"">
        <span class=""setting-label""><span class=""setting-icon"">🔗</span> Giằng ngang</span>
        <select class=""batch-select"" id=""batch-brace""><option selected>1</option><option>2</option><option>3</option></select>
    </div>
    <div class=""setting-row"">
        <span class=""setting-label""><span class=""setting-icon"">📏</span> Xà gồ</span>
        <select class=""batch-select"" id=""batch-purlin""><option selected>1</option><option>2</option><option>3</option></select>
    </div>
    <div class=""setting-row"">
        <span class=""setting-label""><span class=""setting-icon"">🪵</span> Ván khuôn</span>
        <select class=""batch-select"" id=""batch-formwork""><option>1</option><option selected>2</option><option>3</option><option>4</option><option>5</option></select>
    </div>
    <button class=""settings-btn"" onclick=""applySettings()"">🔄 Cập nhật Timeline</button>
</div>

<div id=""gantt-container""></div>
<div id=""controls"">
    <div id=""timeline-row"">
        <button class=""btn"" id=""btn-prev"" title=""Lùi"">⏪</button>
        <button class=""btn"" id=""btn-play"" title=""Phát"">▶</button>
        <button class=""btn"" id=""btn-next"" title=""Tiến"">⏩</button>
        <input type=""range"" id=""timeline"" min=""0"" max=""1"" value=""0"" step=""1"">
        <span id=""speed-label"">1x</span>
        <button class=""btn"" id=""btn-speed"" title=""Tốc độ"">⚡</button>
        <button class=""btn"" id=""btn-settings"" title=""Thiết lập"">⚙</button>
    </div>
    <div id=""info-row"">
        <div id=""phase-label"">Bấm ▶ để xem lắp dựng giáo</div>
        <div id=""phase-info""></div>
        <div id=""progress""></div>
    </div>
</div>

<script src=""https://cdnjs.cloudflare.com/ajax/libs/three.js/r128/three.min.js""></script>
<script>
const RAW_PHASES = ___PHASESJSON___;

// ====== THREE.JS SETUP ======
const container = document.getElementById('canvas-container');
const scene = new THREE.Scene();
scene.background = new THREE.Color(0x0f1923);
scene.fog = new THREE.Fog(0x0f1923, 10, 500);

const camera = new THREE.PerspectiveCamera(50, window.innerWidth / window.innerHeight, 0.1, 1000);
const renderer = new THREE.WebGLRenderer({ antialias: true, alpha: true });
renderer.setSize(window.innerWidth, window.innerHeight);
renderer.setPixelRatio(Math.min(window.devicePixelRatio, 2));
renderer.shadowMap.enabled = true;
renderer.shadowMap.type = THREE.PCFSoftShadowMap;
container.appendChild(renderer.domElement);

// Lights
const ambientLight = new THREE.AmbientLight(0xffffff, 0.5);
scene.add(ambientLight);
const dirLight = new THREE.DirectionalLight(0xffffff, 0.8);
dirLight.position.set(30, 50, 20);
dirLight.castShadow = true;
dirLight.shadow.mapSize.width = 2048;
dirLight.shadow.mapSize.height = 2048;
scene.add(dirLight);
scene.add(new THREE.DirectionalLight(0x8090b0, 0.3)).position.set(-20, 10, -10);

// ====== BOUNDS ======
let allBounds = new THREE.Box3();
RAW_PHASES.forEach(p => {
    p.meshes.forEach(m => {
        const hw = m.w/2, hh = m.h/2, hl = m.l/2;
        allBounds.expandByPoint(new THREE.Vector3(m.x-hw, m.y-hh, m.z-hl));
        allBounds.expandByPoint(new THREE.Vector3(m.x+hw, m.y+hh, m.z+hl));
    });
});

const sceneCenter = allBounds.isEmpty() ? new THREE.Vector3() : allBounds.getCenter(new THREE.Vector3());
const sceneSize = allBounds.isEmpty() ? new THREE.Vector3(10,10,10) : allBounds.getSize(new THREE.Vector3());

const maxDim = Math.max(sceneSize.x, sceneSize.z) * 1.5;
const gridDim = Math.max(50, maxDim);
const ground = new THREE.Mesh(
    new THREE.PlaneGeometry(gridDim*2, gridDim*2),
    new THREE.MeshStandardMaterial({ color: 0x1a2636, roughness: 0.9 })
);
ground.rotation.x = -Math.PI/2; ground.receiveShadow = true;
scene.add(ground);
const grid = new THREE.GridHelper(gridDim, Math.ceil(gridDim/5), 0x2a3a5e, 0x1a2a4e);
scene.add(grid);

if (!allBounds.isEmpty()) {
    ground.position.set(sceneCenter.x, allBounds.min.y - 0.05, sceneCenter.z);
    grid.position.set(sceneCenter.x, allBounds.min.y - 0.02, sceneCenter.z);
    dirLight.target.position.copy(sceneCenter);
    scene.add(dirLight.target);
}

// ====== ORBIT CAMERA ======
let isDown = false, prevX = 0, prevY = 0;
let theta = Math.PI/4, phi = Math.PI/3.5;
let radius = Math.max(sceneSize.x, sceneSize.y, sceneSize.z) * 0.9;
if (radius < 10) radius = 10;

function updateCameraOrbit() {
    camera.position.x = sceneCenter.x + radius * Math.sin(phi) * Math.cos(theta);
    camera.position.y = sceneCenter.y + radius * Math.cos(phi);
    camera.position.z = sceneCenter.z + radius * Math.sin(phi) * Math.sin(theta);
    camera.lookAt(sceneCenter);
}
updateCameraOrbit();

renderer.domElement.addEventListener('mousedown', e => { isDown = true; prevX = e.clientX; prevY = e.clientY; });
window.addEventListener('mouseup', () => { isDown = false; });
window.addEventListener('mousemove', e => {
    if (!isDown) return;
    theta -= (e.clientX - prevX) * 0.005;
    phi -= (e.clientY - prevY) * 0.005;
    phi = Math.max(0.1, Math.min(Math.PI - 0.1, phi));
    prevX = e.clientX; prevY = e.clientY;
    updateCameraOrbit();
});
renderer.domElement.addEventListener('wheel', e => {
    radius *= e.deltaY > 0 ? 1.08 : 0.92;
    radius = Math.max(2, Math.min(500, radius));
    updateCameraOrbit();
});
renderer.domElement.addEventListener('touchstart', e => {
    if (e.touches.length === 1) { isDown = true; prevX = e.touches[0].clientX; prevY = e.touches[0].clientY; }
}, {passive: true});
renderer.domElement.addEventListener('touchmove', e => {
    if (!isDown || e.touches.length !== 1) return;
    theta -= (e.touches[0].clientX - prevX) * 0.005;
    phi -= (e.touches[0].clientY - prevY) * 0.005;
    phi = Math.max(0.1, Math.min(Math.PI - 0.1, phi));
    prevX = e.touches[0].clientX; prevY = e.touches[0].clientY;
    updateCameraOrbit();
}, {passive: true});
renderer.domElement.addEventListener('touchend', () => { isDown = false; });

// ====== BATCH SPLITTING + SUB-PHASE ENGINE ======
let displayPhases = [];
let displayGroups = [];
let totalDisplayPhases = 0;
let totalElementCount = 0;
let totalStats = {};

function getBatchCount(typeKey) {
    if (typeKey === 'base_jack' || typeKey === 'column' || typeKey === 'u_head') return parseInt(document.getElementById('batch-col').value) || 2;
    if (typeKey === 'brace') return parseInt(document.getElementById('batch-brace').value) || 1;
    if (typeKey === 'purlin_main' || typeKey === 'purlin_sub') return parseInt(document.getElementById('batch-purlin').value) || 1;
    if (typeKey === 'formwork_slab' || typeKey === 'formwork_bot' || typeKey === 'formwork_side') return parseInt(document.getElementById('batch-formwork').value) || 2;
    return 1;
}

function splitMeshes(meshes, numBatches) {
    if (numBatches <= 1 || meshes.length <= 1) return [meshes];
    const withPos = meshes.map(m => ({ m, cx: m.x + m.z }));
    withPos.sort((a, b) => a.cx - b.cx);
    const batches = [];
    const batchSize = Math.ceil(withPos.length / numBatches);
    for (let i = 0; i < withPos.length; i += batchSize) {
        batches.push(withPos.slice(i, i + batchSize).map(w => w.m));
    }
    return batches;
}

function buildDisplayPhases() {
    displayGroups.forEach(dg => { if(dg.groupWire) scene.remove(dg.groupWire); if(dg.groupSolid) scene.remove(dg.groupSolid); });
    displayGroups = [];
    displayPhases = [];
    totalElementCount = 0;
    totalStats = {};

    const typeKeys = ['base_jack','column','brace','u_head','purlin_main','purlin_sub','formwork_slab','formwork_bot','formwork_side'];
    typeKeys.forEach(k => { totalStats[k] = { count: 0, len: 0, area: 0 }; });

    RAW_PHASES.forEach(phase => {
        const numBatches = getBatchCount(phase.type);
        const batches = splitMeshes(phase.meshes, numBatches);
        totalElementCount += phase.count;

        if (totalStats[phase.type] !== undefined) {
            totalStats[phase.type].count += phase.count;
            phase.meshes.forEach(m => {
                totalStats[phase.type].len += (m.len || 0);
                totalStats[phase.type].area += (m.area || 0);
            });
        }

        batches.forEach((batch, bIdx) => {
            const batchLabel = batches.length > 1 ? ` (Đợt ${bIdx+1}/${batches.length})` : '';

            // SUB-PHASE 1: Wireframe (Sắp xếp vị trí)
            displayPhases.push({
                type: phase.type, label: phase.label + batchLabel,
                icon: phase.icon, color: phase.color,
                subPhase: 'wireframe', subLabel: '🔲 Sắp xếp vị trí',
                meshes: batch, meshCount: batch.length
            });

            // SUB-PHASE 2: Solid (Lắp dựng)
            displayPhases.push({
                type: phase.type, label: phase.label + batchLabel,
                icon: phase.icon, color: phase.color,
                subPhase: 'solid', subLabel: '🏗️ Lắp dựng',
                meshes: batch, meshCount: batch.length
            });
        });
    });

    totalDisplayPhases = displayPhases.length;

    displayPhases.forEach((dp, idx) => {
        const color = new THREE.Color(dp.color);

        if (dp.subPhase === 'wireframe') {
            const groupWire = new THREE.Group();
            groupWire.visible = false;
            dp.meshes.forEach(m => {
                const groupObj = new THREE.Group();
                groupObj.position.set(m.x, m.y, m.z);
                if (m.r) groupObj.rotation.y = -m.r;

                let geoArr = [];
                if (m.s === 'base') {
                    geoArr.push({ geo: new THREE.BoxGeometry(m.w, m.h * 0.1, m.l), py: -m.h/2 + m.h*0.05 });
                    geoArr.push({ geo: new THREE.CylinderGeometry(Math.min(m.w, m.l)/4, Math.min(m.w, m.l)/4, m.h*0.9, 12), py: m.h*0.05 });
                } else if (m.s === 'uhead') {
                    geoArr.push({ geo: new THREE.BoxGeometry(m.w, m.h * 0.1, m.l), py: m.h/2 - m.h*0.05 });
                    geoArr.push({ geo: new THREE.CylinderGeometry(Math.min(m.w, m.l)/4, Math.min(m.w, m.l)/4, m.h*0.9, 12), py: -m.h*0.05 });
                } else if (m.s === 'c') {
                    geoArr.push({ geo: new THREE.CylinderGeometry(Math.min(m.w, m.l)/2, Math.min(m.w, m.l)/2, m.h, 12), py: 0 });
                } else {
                    geoArr.push({ geo: new THREE.BoxGeometry(m.w, m.h, m.l), py: 0 });
                }
                
                const mat = new THREE.LineBasicMaterial({ color: color, transparent: true, opacity: 0 });
                geoArr.forEach(item => {
                    const edges = new THREE.EdgesGeometry(item.geo);
                    const line = new THREE.LineSegments(edges, mat);
                    line.position.y = item.py;
                    groupObj.add(line);
                });
                groupWire.add(groupObj);
            });
            scene.add(groupWire);
            displayGroups.push({ groupWire, groupSolid: null, dp });
        } else {
            const groupSolid = new THREE.Group();
            groupSolid.visible = false;
            dp.meshes.forEach(m => {
                const groupObj = new THREE.Group();
                groupObj.position.set(m.x, m.y, m.z);
                if (m.r) groupObj.rotation.y = -m.r;

                let geoArr = [];
                if (m.s === 'base') {
                    geoArr.push({ geo: new THREE.BoxGeometry(m.w, m.h * 0.1, m.l), py: -m.h/2 + m.h*0.05 });
                    geoArr.push({ geo: new THREE.CylinderGeometry(Math.min(m.w, m.l)/4, Math.min(m.w, m.l)/4, m.h*0.9, 12), py: m.h*0.05 });
                } else if (m.s === 'uhead') {
                    geoArr.push({ geo: new THREE.BoxGeometry(m.w, m.h * 0.1, m.l), py: m.h/2 - m.h*0.05 });
                    geoArr.push({ geo: new THREE.CylinderGeometry(Math.min(m.w, m.l)/4, Math.min(m.w, m.l)/4, m.h*0.9, 12), py: -m.h*0.05 });
                } else if (m.s === 'c') {
                    geoArr.push({ geo: new THREE.CylinderGeometry(Math.min(m.w, m.l)/2, Math.min(m.w, m.l)/2, m.h, 12), py: 0 });
                } else {
                    geoArr.push({ geo: new THREE.BoxGeometry(m.w, m.h, m.l), py: 0 });
                }

                const mat = new THREE.MeshStandardMaterial({
                    color: color, roughness: 0.7, metalness: 0.1,
                    transparent: true, opacity: 0
                });
                
                geoArr.forEach(item => {
                    const mesh3 = new THREE.Mesh(item.geo, mat);
                    mesh3.position.y = item.py;
                    mesh3.castShadow = true; mesh3.receiveShadow = true;
                    groupObj.add(mesh3);
                });
                groupSolid.add(groupObj);
            });
            scene.add(groupSolid);
            displayGroups.push({ groupWire: null, groupSolid, dp });
        }
    });

    const ganttContainer = document.getElementById('gantt-container');
    ganttContainer.innerHTML = '';
    displayPhases.forEach((dp, idx) => {
        const bar = document.createElement('div');
        bar.className = 'gantt-bar';
        bar.style.backgroundColor = dp.color;
        bar.title = `${dp.icon} ${dp.label} - ${dp.subLabel}`;
        bar.onclick = () => setPhase(idx + 1);
        ganttContainer.appendChild(bar);
    });

    timeline.max = totalDisplayPhases;
    timeline.value = 0;
    currentPhase = 0;
    setPhase(0);
}

// ====== ANIMATION STATE ======
let currentPhase = 0;
let playing = false;
let speed = 1;
const speeds = [0.5, 1, 2, 4];
let speedIdx = 1;
let animTimer = 0;
let sunAngle = 0; // Sun auto-animation

const timeline = document.getElementById('timeline');
const btnPlay = document.getElementById('btn-play');
const phaseLabel = document.getElementById('phase-label');
const phaseInfo = document.getElementById('phase-info');
const progressEl = document.getElementById('progress');
const speedLabel = document.getElementById('speed-label');

function setPhase(p) {
    currentPhase = Math.max(0, Math.min(totalDisplayPhases, p));
    timeline.value = currentPhase;

    displayGroups.forEach((dg, i) => {
        const shouldShow = i < currentPhase;
        const isActive = (i === currentPhase - 1);

        if (dg.groupWire) {
            const solidDone = (i + 1) < currentPhase;
            dg.groupWire.visible = shouldShow;
            dg.groupWire.traverse(child => {
                if (child.isLineSegments) {
                    if (solidDone) { child.material.opacity = 0; child.visible = false; }
                    else if (shouldShow) { child.material.opacity = 1; child.visible = true; }
                }
            });
        }

        if (dg.groupSolid) {
            dg.groupSolid.visible = shouldShow;
            if (isActive) {
                dg.groupSolid.traverse(child => {
                    if (child.isMesh) { child.material.transparent = true; child.material.opacity = 0.15; }
                });
            } else if (shouldShow) {
                dg.groupSolid.traverse(child => {
                    if (child.isMesh) { child.material.opacity = 1; child.material.transparent = false; }
                });
            }
        }
    });

    if (currentPhase > 0 && currentPhase <= totalDisplayPhases) {
        const dp = displayPhases[currentPhase - 1];
        phaseLabel.textContent = dp.icon + ' ' + dp.label;
        phaseInfo.textContent = dp.subLabel + ' (' + dp.meshCount + ' phần tử)';
    } else {
        phaseLabel.textContent = 'Bấm ▶ để xem lắp dựng giáo';
        phaseInfo.textContent = '';
    }

    // Cập nhật thống kê
    let shownCount = 0;
    let curStats = {};
    const typeKeys = ['base_jack','column','brace','u_head','purlin_main','purlin_sub','formwork_slab','formwork_bot','formwork_side'];
    typeKeys.forEach(k => { curStats[k] = { count: 0, len: 0, area: 0 }; });

    for (let i = 0; i < currentPhase && i < displayPhases.length; i++) {
        const dp = displayPhases[i];
        if (dp.subPhase === 'solid') {
            shownCount += dp.meshCount;
            if (curStats[dp.type] !== undefined) {
                curStats[dp.type].count += dp.meshCount;
                dp.meshes.forEach(m => {
                    curStats[dp.type].len += (m.len || 0);
                    curStats[dp.type].area += (m.area || 0);
                });
            }
        }
    }

    const pct = totalDisplayPhases > 0 ? Math.round(currentPhase / totalDisplayPhases * 100) : 0;
    document.getElementById('st-count').textContent = shownCount + ' / ' + totalElementCount;
    document.getElementById('st-phase').textContent = currentPhase + ' / ' + totalDisplayPhases;
    document.getElementById('st-pct').textContent = pct + '%';
    document.getElementById('progress-bar').style.width = pct + '%';
    progressEl.textContent = currentPhase + ' / ' + totalDisplayPhases;

    typeKeys.forEach(k => {
        const el = document.getElementById('st-' + k);
        if (el) el.textContent = curStats[k].count + ' / ' + (totalStats[k]?.count || 0);
        const elLen = document.getElementById('st-' + k + '-len');
        if (elLen) elLen.textContent = curStats[k].len.toFixed(1) + ' / ' + (totalStats[k]?.len || 0).toFixed(1) + ' m';
        const elArea = document.getElementById('st-' + k + '-area');
        if (elArea) elArea.textContent = curStats[k].area.toFixed(1) + ' / ' + (totalStats[k]?.area || 0).toFixed(1) + ' m²';
    });

    // Gantt Sync
    const ganttBars = document.querySelectorAll('.gantt-bar');
    ganttBars.forEach((b, idx) => {
        if (idx < currentPhase) b.classList.add('active');
        else b.classList.remove('active');
    });
}

btnPlay.addEventListener('click', () => {
    playing = !playing;
    btnPlay.textContent = playing ? '⏸' : '▶';
    btnPlay.classList.toggle('active', playing);
    if (playing && currentPhase >= totalDisplayPhases) currentPhase = 0;
});

document.getElementById('btn-prev').addEventListener('click', () => { setPhase(currentPhase - 1); });
document.getElementById('btn-next').addEventListener('click', () => { setPhase(currentPhase + 1); });
timeline.addEventListener('input', () => { setPhase(parseInt(timeline.value)); });

document.getElementById('btn-speed').addEventListener('click', () => {
    speedIdx = (speedIdx + 1) % speeds.length;
    speed = speeds[speedIdx];
    speedLabel.textContent = speed + 'x';
});

document.getElementById('btn-settings').addEventListener('click', toggleSettings);
function toggleSettings() {
    document.getElementById('settings-panel').classList.toggle('show');
    document.getElementById('settings-overlay').classList.toggle('show');
}

function applySettings() {
    toggleSettings();
    if (playing) { playing = false; btnPlay.textContent = '▶'; btnPlay.classList.remove('active'); }
    buildDisplayPhases();
}

// ====== SUN AUTO-ANIMATION ======
function updateSun(t) {
    const angle = (t - 6) / 12 * Math.PI;
    const r = Math.max(200, sceneSize.x * 1.5, sceneSize.z * 1.5);
    dirLight.position.set(
        sceneCenter.x + Math.cos(Math.PI - angle) * r,
        sceneCenter.y + Math.sin(angle) * r,
        sceneCenter.z + 50
    );
    dirLight.intensity = Math.max(0.1, Math.sin(angle) * 1.5);
}

const clock = new THREE.Clock();

function animate() {
    requestAnimationFrame(animate);
    const delta = clock.getDelta();

    // Sun auto-rotate (6h → 18h cycle, 30 giây = 1 ngày)
    sunAngle += delta * 0.4; // ~30s cho 1 chu kỳ ngày
    const sunHour = 6 + (sunAngle % 12);
    updateSun(sunHour);

    if (playing) {
        animTimer += delta * speed;
        if (animTimer >= 1.0) {
            animTimer = 0;
            setPhase(currentPhase + 1);
            if (currentPhase >= totalDisplayPhases) {
                playing = false;
                btnPlay.textContent = '▶';
                btnPlay.classList.remove('active');
            }
        }
    }

    // Fade-in animation
    displayGroups.forEach(dg => {
        if (!dg.groupSolid || !dg.groupSolid.visible) return;
        dg.groupSolid.traverse(child => {
            if (child.isMesh && child.material.transparent && child.material.opacity < 1) {
                child.material.opacity = Math.min(1, child.material.opacity + delta * 1.5);
                if (child.material.opacity >= 0.99) {
                    child.material.opacity = 1;
                    child.material.transparent = false;
                }
            }
        });
    });

    renderer.render(scene, camera);
}

animate();

window.addEventListener('resize', () => {
    camera.aspect = window.innerWidth / window.innerHeight;
    camera.updateProjectionMatrix();
    renderer.setSize(window.innerWidth, window.innerHeight);
});

buildDisplayPhases();
</script>
</body>
</html>"

        ' Replace swaps every occurrence, so both the page title and the header receive the
        ' project name.
        html = html.Replace("___PROJECT_NAME___", EscapeJs(projectName))
        ' The JSON is inserted as a JavaScript expression, not a string, so it must be a valid
        ' array literal. Each group of n meshes splits into batches of ceil(n/k), and each batch
        ' becomes two steps; for example, 10 columns at the default k=2 give batches of 5 and 5,
        ' which is four steps. With all nine types present, each holding more than one mesh, and
        ' default settings, the timeline has 30 steps. Playback advances one step per second at
        ' 1x.
        html = html.Replace("___PHASESJSON___", phasesJson)
        ' The caller writes the returned text to disk as UTF-8. The page needs network access to
        ' load Three.js from its public CDN before it can render. Its stats count only solid steps
        ' reached so far, against totals over all meshes.
        Return html
    End Function
End Class
End Namespace

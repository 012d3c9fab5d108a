' Inserts a cut-steel group table into the current space, built from tab-separated rows of text,
' with optional per-row drawings placed in its last column. InsertCutsteelTableGetPoint builds a
' preview, lets the user drag it or places it automatically, then rebuilds the table at the chosen
' point and commits it. CreateCutsteelTable does the layout: it measures cell texts, sizes
' columns, and returns grid lines, a title and aligned texts as unsaved objects. The module keeps
' the last insertion point and table extents between calls, so each unattended insertion lands
' beside the previous table.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic
Namespace CatThep
Friend Module CreateCutSteelTables
    ''' <summary>
    ''' Point where the most recent table was built.
    ''' </summary>
    Public Property DragPoint As Point3d = Point3d.Origin
    ''' <summary>
    ''' Extents of the most recently committed table, used to place the next table when no point is
    ''' asked for.
    ''' </summary>
    Public Property LastTableExtents3d As New Extents3d

    ''' <summary>
    ''' Returns OK after committing the table, or Keyword with the keyword in kw. When specify is
    ''' False no prompt is shown and the table goes to the right of the last one.
    ''' </summary>
    Public Function InsertCutsteelTableGetPoint(contents As String, specify As Boolean, header As String, title As String, ByRef kw As String, KeyPath As String, Optional dbss As List(Of DBObjectCollection) = Nothing, Optional xdatas As List(Of ResultBuffer) = Nothing) As PromptStatus
        Dim db = HostApplicationServices.WorkingDatabase
        Dim ed = Application.DocumentManager.MdiActiveDocument.Editor
        ' Preview copy for dragging. xdatas is not passed here, so the header placeholder that
        ' CreateCutsteelTable inserts into that list is added only once, by the real build.
        Dim dbs = CreateCutsteelTable(New Point3d(0, 0, 0), contents, header, title, KeyPath:=KeyPath, dbss:=dbss)
        Dim jopts As New JigPromptPointOptions(vbLf & "Xác định điểm đặt")
        jopts.Keywords.Add("Copy")
        jopts.Keywords.Default = "Copy"
        jopts.UserInputControls = UserInputControls.NullResponseAccepted
        Dim jig As New InsertTalbeJig(jopts, dbs)
        ' Without specify, prs stays Nothing and the status is forced to OK, so the Keyword branch
        ' can only be reached after a real drag.
        Dim prs = If(specify, ed.Drag(jig), Nothing)
        Dim pst = If(specify, prs.Status, PromptStatus.OK)
        ' Preview objects were never added to the database, so they are disposed here and rebuilt
        ' at the final point.
        For Each pdbo As DBObject In dbs : pdbo.Dispose() : Next : dbs.Dispose()
        ' Same text-height rule as CreateCutsteelTable: registry value, default 200, never below
        ' 100.
        Dim th As Double = Math.Max(100, Regs.Get(KeyPath, "TextHeight", 200))

        If pst = PromptStatus.OK Then
            Dim pt As New Point3d
            If Not specify Then
                ' Offset from the previous table's upper-right corner. With th = 200 this is 2000
                ' right and 500 down.
                pt = LastTableExtents3d.MaxPoint.Move(10 * th, -2.5 * th, 0)
            Else
                pt = jig.DragPoint
            End If
            DragPoint = pt
            Using Curs.Document.LockDocument()
                Using tr = db.TransactionManager.StartTransaction
                    Dim cur As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    dbs = CreateCutsteelTable(DragPoint, contents, header, title, KeyPath, dbss, xdatas:=xdatas)
                    LastTableExtents3d = New Extents3d
                    For Each dbo As DBObject In dbs
                        Dim ent As Entity = TryCast(dbo, Entity)
                        cur.AppendEntity(ent)
                        tr.AddNewlyCreatedDBObject(ent, True)

                        Dim dr As Curve = TryCast(ent, Curve)
                        If dr.IsNN Then LastTableExtents3d.AddExtents(dr.Bounds.Value)
                    Next
                    ' Extents of every returned object, the title included. They become the
                    ' reference for the drawings below and for the next unattended insertion.
                    Dim ext As Extents3d = dbs.GetExtents

                    LastTableExtents3d = ext
                    If dbss.IsNN AndAlso dbss.Any(Function(x) x.Count > 0) Then

                        ' w repeats the width CreateCutsteelTable gives the last column, so
                        ' shifting left by half of it aims at that column's centre.
                        Dim w = dbss.FirstOrDefault(Function(x) x.Count > 0).GetExtents.Width + 5 * th
                        ' Each drawing collection is placed one row lower than the previous one.
                        ' The step of 5·th matches the row height used when dbss is supplied.
                        Dim dy = -7.5 * th
                        For Each dbx In dbss
                            Dim wext As Extents3d = dbx.GetExtents
                            For Each ent As Entity In dbx
                                Dim sid As ObjectId = Tbls.Search(db, "S.STEXT", Tbls.TBType.TextStyle)
                                If TypeOf (ent) Is DBText Then
                                    Dim t As DBText = ent
                                    t.TextStyleId = sid
                                ElseIf TypeOf (ent) Is MText Then
                                    Dim t As MText = ent
                                    t.TextStyleId = sid
                                End If
                                Tbls.SetLayer(ent, mdl_setup_sxcad.LA_TEXT())
                                ' Moves the collection so the centre of its own extents lands on
                                ' the target point in its row.
                                ent.TransformBy(Matrix3d.Displacement(wext.MiddleCenter.GetVectorTo(ext.MaxPoint.Move(-0.5 * w, dy, 0))))
                                cur.AppendEntity(ent)
                                tr.AddNewlyCreatedDBObject(ent, True)
                            Next
                            dy += -5 * th
                        Next
                    End If
                    tr.Commit()
                End Using
            End Using
        ElseIf pst = PromptStatus.Keyword Then
            kw = prs.StringResult
        End If

        InsertCutsteelTableGetPoint = pst

    End Function

    ''' <summary> Tạo bảng Nhóm thép cắt giới thiệu tên thép, catalog .</summary>
    ''' <param name="contents">        Tên nhóm thép sắp xếp dạng bảng </param>
    ''' <param name="header">        Ghi đè bắt đầu bảng - Header </param>
    ''' <param name="title">        Ghi đè title bảng </param>
    Public Function CreateCutsteelTable(pt As Point3d, contents As String, header As String, title As String, keypath As String, Optional dbss As List(Of DBObjectCollection) = Nothing, Optional xdatas As List(Of ResultBuffer) = Nothing) As DBObjectCollection
        ' Builds the table with its top-left corner at pt. Column 0 is an added numbering column
        ' ("STT", then 01, 02…), and each line of contents becomes one row.
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor : Dim db = HostApplicationServices.WorkingDatabase
        Dim th As Double = Math.Max(100, Regs.Get(keypath, "TextHeight", 200))
        Dim LA_TEXT = Tbls.Search(db, mdl_setup_sxcad.LA_TEXT(), Tbls.TBType.Layer) : Dim TX_STEXT = Tbls.Search(db, "S.STEXT", Tbls.TBType.TextStyle)
        Dim dbs As New DBObjectCollection
        Dim cellContents = If(header <> "", header & vbLf, "") & contents
        Dim lists As String() = cellContents.Split(vbLf)
        ' Keeps xdatas(r) aligned with row r once the header is prepended, so the header row gets
        ' no xdata. This changes the caller's list.
        If Not header = "" AndAlso xdatas.IsNN Then xdatas.Insert(0, Nothing)
        Dim firstLine = If(header <> "", header.Split(vbTab), lists(0).Split(vbTab))
        ' Column count comes from the first line plus one for the numbering column. Cells beyond
        ' that count in later rows are dropped.
        Dim numberRows = lists.Length : Dim numberColumns = firstLine.Length + 1
        Dim textArr(numberRows - 1, numberColumns - 1) As DBText
        Dim columnWidth As New DoubleCollection
        Dim rowHeight As New DoubleCollection
        ' Row height for data rows, and the starting column width. Both are doubled when drawings
        ' are embedded, so the drawings have room.
        Dim textHeigth As Double = (If(dbss.IsNN, 5, 2.5)) * th
        Dim columnSpacing As Double = (If(dbss.IsNN, 5, 2.5)) * th
        For c As Integer = 0 To numberColumns - 1 : columnWidth.Add(columnSpacing) : Next
        If dbss.IsNN Then
            Dim dbs0 = dbss.FirstOrDefault(Function(x) x.Count > 0)
            ' The last column is made wide enough for the first non-empty drawing, plus a margin.
            If dbs0.IsNN Then columnWidth(numberColumns - 1) = dbs0.GetExtents.Width + 5 * th
        End If
        Dim rowExtmax As New DoubleCollection
        Dim columnExtmax As New DoubleCollection
        For r As Integer = 0 To numberRows - 1
            If r = 0 Then rowExtmax.Add(2.5 * th) Else rowExtmax.Add(textHeigth)
        Next

        For c As Integer = 0 To numberRows - 1
            If c = 0 Then columnExtmax.Add(2.5 * th) Else columnExtmax.Add(textHeigth)
        Next

        ' Turns row heights into running totals, and the leading 0 makes entry r the top offset of
        ' row r. For th = 200, no dbss and 3 rows, this gives 0, 500, 1000, 1500, the last being
        ' the total height.
        For ir As Integer = 1 To numberRows - 1
            columnExtmax(ir) += columnExtmax(ir - 1)
        Next : columnExtmax.Insert(0, 0)
        Dim lzero As Boolean = True
        For r As Integer = 0 To numberRows - 1
            ' lzero is always True here, so every row is prefixed with its numbering cell.
            If lzero Then lists(r) = If(r = 0, "STT" & vbTab, r.ToString("00") & vbTab) & lists(r)
            Dim columns = lists(r).Split(vbTab)

            For c As Integer = 0 To numberColumns - 1
                If Not (c >= columns.Length OrElse columns(c) = "") Then
                    Dim colText As New DBText
                    If TX_STEXT <> Nothing Then colText.TextStyleId = TX_STEXT
                    colText.LayerId = LA_TEXT
                    colText.ColorIndex = 256
                    If xdatas.IsNN AndAlso xdatas.Count > r AndAlso xdatas(r).IsNN Then
                        colText.XData = xdatas(r)
                    End If
                    ' Cell text goes through a field, so field codes in the input are evaluated
                    ' rather than shown raw.
                    Dim newField As New Field(columns(c)) : newField.Evaluate() : colText.SetField(newField)
                    colText.Height = th
                    ' Width is measured before positioning. It does not depend on position.
                    Dim tw = colText.Bounds.Value.Width
                    colText.Position = pt
                    ' Widens the column to a multiple of columnSpacing at least 1.3 times the text
                    ' width. For spacing 500 and width 800: 1.3·800 = 1040, which rounds up to 3
                    ' steps, giving 1500.
                    If columnWidth(c) < tw * 1.3 Then columnWidth(c) = Math.Ceiling(1.3 * tw / columnSpacing) * columnSpacing
                    textArr(r, c) = colText
                End If
            Next

        Next
        ' Despite the name, rowHeight becomes running column widths with a leading 0. Entry c is
        ' the left offset of column c, and entry numberColumns is the total width.
        For c As Integer = 0 To numberColumns - 1
            rowHeight.Add(columnWidth(c))
        Next
        For c As Integer = 1 To numberColumns - 1
            rowHeight(c) += rowHeight(c - 1)
        Next : rowHeight.Insert(0, 0)


        For r As Integer = 0 To numberRows - 1
            ' Top border of row r across the full width.
            Dim hl As New Line(New Point3d(pt.X, pt.Y - columnExtmax(r), 0), New Point3d(pt.X + rowHeight(numberColumns), pt.Y - columnExtmax(r), 0))
            hl.LayerId = LA_TEXT : hl.ColorIndex = 7
            dbs.Add(hl)
            If r = 0 Then
                If title <> "" Then
                    Dim txt As New DBText
                    txt.Height = th
                    txt.TextString = title
                    If TX_STEXT <> Nothing Then txt.TextStyleId = TX_STEXT
                    txt.LayerId = LA_TEXT : txt.ColorIndex = 256
                    Dim tw = txt.Bounds.Value.Width, txh = txt.Bounds.Value.Height
                    ' The title is centred horizontally above the top border, one text height
                    ' above it.
                    Dim pta = New Point3d(pt.X + 0.5 * rowHeight(numberColumns), pt.Y + txh, 0)
                    Dim ptb = New Point3d(pta.X - 0.5 * tw, pta.Y - 0.5 * txh, 0)
                    txt.Position = pta
                    txt.VerticalMode = TextVerticalMode.TextVerticalMid : txt.HorizontalMode = TextHorizontalMode.TextCenter
                    txt.Position = ptb : txt.AlignmentPoint = pta
                    dbs.Add(txt)
                End If
                ' Right border and bottom border, drawn once with the first row.
                hl = New Line(New Point3d(pt.X + rowHeight(numberColumns), pt.Y, 0),
                            New Point3d(pt.X + rowHeight(numberColumns), pt.Y - columnExtmax(numberRows), 0))
                hl.LayerId = LA_TEXT : hl.ColorIndex = 7
                dbs.Add(hl)
                hl = New Line(New Point3d(pt.X, pt.Y - columnExtmax(numberRows), 0),
                            New Point3d(pt.X + rowHeight(numberColumns), pt.Y - columnExtmax(numberRows), 0))
                hl.LayerId = LA_TEXT : hl.ColorIndex = 7
                dbs.Add(hl)
            End If
            For c As Integer = 0 To numberColumns - 1
                If textArr(r, c) Is Nothing Then Continue For
                Dim csx = textArr(r, c)
                Dim cw = csx.Bounds.Value.Width, ch = csx.Bounds.Value.Height
                Dim ptp As Point3d = pt : Dim ptp1 As Point3d = pt
                csx.VerticalMode = TextVerticalMode.TextVerticalMid : Dim d As Double = 0
                ' With lzero True the short-circuit makes every column-0 cell centred, as are
                ' header cells when a header was given.
                If (r = 0 AndAlso header <> "") OrElse (c = 0 AndAlso (Not (Not lzero AndAlso Not textArr(0, c).TextString.ToUpper = "STT") OrElse textArr(0, c).TextString.ToUpper = "ORDER")) Then
                    csx.HorizontalMode = TextHorizontalMode.TextCenter
                    ptp1 = New Point3d(pt.X + rowHeight(c) + 0.5 * columnWidth(c), pt.Y - columnExtmax(r) - 0.5 * rowExtmax(r), 0)
                    ptp = New Point3d(ptp1.X - 0.5 * cw, ptp1.Y - 0.5 * ch, 0)
                ElseIf Double.TryParse(csx.TextString, d) Then
                    csx.HorizontalMode = TextHorizontalMode.TextRight
                    ptp1 = New Point3d(pt.X + rowHeight(c) + 0.9 * columnWidth(c), pt.Y - columnExtmax(r) - 0.5 * rowExtmax(r), 0)
                    ptp = New Point3d(ptp1.X - cw, ptp1.Y - 0.5 * ch, 0)
                Else
                    csx.HorizontalMode = TextHorizontalMode.TextLeft
                    ptp1 = New Point3d(pt.X + rowHeight(c) + 0.1 * columnWidth(c), pt.Y - columnExtmax(r) - 0.5 * rowExtmax(r), 0)
                    ptp = New Point3d(ptp1.X, ptp1.Y - 0.5 * ch, 0)
                End If
                ' Non-left justification uses AlignmentPoint. Position is also set from the
                ' measured size.
                csx.Position = ptp : csx.AlignmentPoint = ptp1
                If r = 0 Then
                    ' Left border of column c. It is drawn only when the row-0 cell of that column
                    ' has text, because empty cells are skipped above.
                    hl = New Line(New Point3d(pt.X + rowHeight(c), pt.Y, 0),
                            New Point3d(pt.X + rowHeight(c), pt.Y - columnExtmax(numberRows), 0))
                    hl.LayerId = LA_TEXT : hl.ColorIndex = 7
                    dbs.Add(hl)
                End If
                dbs.Add(textArr(r, c))
            Next
        Next : Return dbs
    End Function

End Module
End Namespace

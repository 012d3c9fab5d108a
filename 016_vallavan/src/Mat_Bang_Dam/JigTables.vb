' Builds tables in the active AutoCAD drawing from text whose rows are separated by linefeeds and
' whose cells are separated by tabs, optionally adding a leading "STT" numbering column. The
' CreateTable overloads and CreateFieldsTable draw a table as loose Line entities plus
' field-backed DBText cells, sizing each column from measured text width and aligning each cell by
' its content. CreateRealTable builds a single native Table entity instead. InsertTableGetPoint
' calls the nine-argument CreateTable twice: first at the origin for a drag preview, then at the
' picked point inside a locked transaction. It records the pick in DragPoint and the bounds of the
' drawn lines in LastTableExtents3d; its text height comes from the tbChieuCao box on
' MyCommands.taodamwpf.
Imports System.Collections.Generic
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Acadapp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Imports vallavan.MyCommands
Imports vallavan.sxBasic

Namespace Mat_Bang_Dam
Module JigTables
    ''' <summary>
    ''' Set only by a successful InsertTableGetPoint; a cancelled drag or a keyword leaves the
    ''' previous point in place.
    ''' </summary>
    Public Property DragPoint As Point3d = Point3d.Origin
    ''' <summary>
    ''' Reset on each successful insert and grown only from Curve entities, so the DBText cells and
    ''' the title drawn above the top line are not included.
    ''' </summary>
    Public Property LastTableExtents3d As New Extents3d
    Public CreateTableXdatas As List(Of ResultBuffer)
    ''' <summary>
    ''' Returns the drag status. kw is written only when the status is Keyword, so callers must
    ''' check the status before reading it. The prompt offers a Copy keyword, which is also set as
    ''' the default.
    ''' </summary>
    Public Function InsertTableGetPoint(ByVal contents As String, ByVal header As String, ByVal title As String, ByRef kw As String, ByVal KeyPath As String, Optional ByVal stt As Boolean = True, Optional ByVal merge As Int32 = 0, Optional ByVal xdatas As List(Of ResultBuffer) = Nothing) As PromptStatus
        Dim db As Database = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase
        Dim ed As Editor = Acadapp.DocumentManager.MdiActiveDocument.Editor
        ' The preview set is built without xdatas and is never added to the database; it exists
        ' only for the jig.
        Dim dbos = CreateTable(New Point3d(0, 0, 0), contents, header, title, KeyPath, stt, Nothing, merge, Nothing)

        Dim jppo As New JigPromptPointOptions(vbLf & "Xác định điểm đặt bảng") With {.UserInputControls = UserInputControls.NullResponseAccepted}
        jppo.Keywords.Add("Copy")
        jppo.Keywords.Default = "Copy"
        Dim jig As InsertTalbeJig = New InsertTalbeJig(jppo, dbos)

        Dim res As PromptResult = ed.Drag(jig)
        ' The preview objects are disposed whatever the drag status, so the committed table is
        ' always a fresh set built from the same inputs.
        For Each dbo As DBObject In dbos
            dbo.Dispose()
        Next

        If res.Status = PromptStatus.OK Then
            DragPoint = jig.DragPoint
            Using (Curs.Document.LockDocument)
                Using trans As Transaction = db.TransactionManager.StartTransaction
                    Dim spaceRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ' xdatas goes only to this final build, so XData lands on the committed texts
                    ' and never on the preview. When a header is given, CreateTable inserts a
                    ' Nothing at the front of the caller's list.
                    dbos = CreateTable(jig.DragPoint, contents, header, title, KeyPath, stt, Nothing, merge, xdatas)
                    LastTableExtents3d = New Extents3d

                    For Each dbo As DBObject In dbos
                        Dim ent As Entity = TryCast(dbo, Entity)
                        ' CreateTable returns only Line and DBText objects, so each TryCast to
                        ' Entity succeeds.
                        spaceRecord.AppendEntity(ent)
                        trans.AddNewlyCreatedDBObject(ent, True)
                        Dim curv As Curve = TryCast(ent, Curve)
                        If IsNN(curv) Then
                            ' Extents3d is a structure and the property returns a copy. The value
                            ' is grown on a local and written back, because calling AddExtents on
                            ' the property would change only a temporary.
                            Dim ext = LastTableExtents3d
                            ext.AddExtents(curv.Bounds.Value)
                            LastTableExtents3d = ext
                        End If
                    Next
                    trans.Commit()
                End Using
            End Using
        ElseIf res.Status = PromptStatus.Keyword Then
            kw = res.StringResult
        End If

        Return res.Status
    End Function
    ''' <summary>
    ''' Rows are the optional title line, then the optional header line, then the content lines.
    ''' Cells sit in one Table at pt, using the database's current table style.
    ''' </summary>
    Public Function CreateRealTable(ByVal pt As Point3d, ByVal contents As String, ByVal header As String, ByVal title As String, ByVal keypath As String, Optional ByVal stt As Boolean = True, Optional ByVal merge As Int32 = 0) As Table
        Dim doc = Acadapp.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        Dim ed As Editor = doc.Editor

        Dim chieucao As Double = 200
        ' The box value replaces 200 only when it exceeds 0.001; empty or unparsable text keeps
        ' 200.
        If MyCommands.taodamwpf.tbChieuCao.Text.ToDouble(0) > 0.001 Then chieucao = MyCommands.taodamwpf.tbChieuCao.Text.ToDouble(0)
        Dim texth As Double = chieucao

        ' Example: title "T", header "A<tab>B", contents "x<tab>y<LF>z<tab>w" give four rows "T",
        ' "A<tab>B", "x<tab>y", "z<tab>w", with two header cells plus STT making three columns.
        Dim contents_splits = (If(title <> "", title & vbLf, "") & If(header <> "", header & vbLf, "") & contents).Split(vbLf)
        Dim header_splits = If(header <> "", header.Split(vbTab), contents_splits(0).Split(vbTab))
        Dim rows = contents_splits.Length
        Dim cols = header_splits.Length + If(stt, 1, 0)
        ' This index marks the header row: 1 below a title, 0 with no title, and -1 without a
        ' header, in which case no row matches.
        Dim title_row_index As Int32 = If(header <> "", If(title = "", 0, 1), -1)

        Dim tbl As Table = New Table()
        tbl.Position = pt

        ' Styles
        tbl.TableStyle = db.Tablestyle
        tbl.SetSize(rows, cols)
        tbl.SetRowHeight(3 * texth)
        If title <> "" Then tbl.Rows(0).Height = 4 * texth

        ' Values
        Dim dcs As New DoubleCollection
        ' dcs holds a width in characters for each column, starting at 0 and only ever raised from
        ' cell text.
        For i As Int32 = 0 To cols - 1 : dcs.Add(0) : Next
        ' The STT column starts below the title row, when there is one.
        Dim stt_first_row As Int32 = If(title <> "", 1, 0)
        For r As Int32 = 0 To rows - 1

            ' With the example above, row 1 becomes "STT<tab>A<tab>B", row 2 "01<tab>x<tab>y" and
            ' row 3 "02<tab>z<tab>w"; the title row gets no number. Without a header, the first
            ' content row takes the "STT" label.
            If stt AndAlso r >= stt_first_row Then contents_splits(r) = (If(r = stt_first_row, "STT" & vbTab, (r - stt_first_row).ToString("00") & vbTab)) & contents_splits(r)
            Dim contents_vals = contents_splits(r).Split(vbTab)
            ' Overrides the 3*texth set for all rows, so the header row is twice as tall as a
            ' content row.
            If r = title_row_index Then tbl.Rows(r).Height = 6 * texth
            For c As Int32 = 0 To cols - 1
                ' Short rows leave their trailing cells empty; values past cols are dropped
                ' because c never reaches them.
                If c < contents_vals.Length Then
                    tbl.Cells(r, c).TextHeight = texth
                    tbl.Cells(r, c).TextString = contents_vals(c)
                    ' Widths grow from text length in every row but the title row.
                    If (title = "" OrElse r <> 0) AndAlso dcs(c) < contents_vals(c).Length Then
                        ' Header text counts only 0.15 per character, so long header labels widen
                        ' a column far less than content of the same length.
                        dcs(c) = contents_vals(c).Length * If(r = title_row_index, 0.15, 1)
                    End If
                    ' Centred for the header row and for text passing IsInteger, right-aligned for
                    ' IsDouble, left-aligned otherwise.
                    If title_row_index = r OrElse contents_vals(c).IsInteger Then
                        tbl.Cells(r, c).Alignment = CellAlignment.MiddleCenter
                    ElseIf contents_vals(c).IsDouble Then
                        tbl.Cells(r, c).Alignment = CellAlignment.MiddleRight
                    Else
                        tbl.Cells(r, c).Alignment = CellAlignment.MiddleLeft
                    End If
                End If
            Next
        Next
        For c As Int32 = 0 To cols - 1
            ' Example: a longest value of 7 characters at texth 200 gives Ceiling(10.5)=11, so
            ' 11*200=2200, which beats the 2000 minimum.
            tbl.Columns(c).Width = Math.Max(10 * texth, Math.Ceiling(dcs(c) * 1.5) * texth)
        Next
        ' Row 0 holds the title line, and its first cell is centred whatever the content test
        ' chose.
        If title <> "" Then tbl.Cells(0, 0).Alignment = CellAlignment.MiddleCenter

        ' The layout is generated only after every size, width and text is set.
        tbl.GenerateLayout()

        Return tbl
    End Function
    ''' <summary>
    ''' Draws the table at pt as a DBObjectCollection that is not yet in any database, so the caller
    ''' must append or dispose it. Row 0 is the header when one is given, and the title is drawn as
    ''' separate text above the top line. dtb is used only to find the S.STEXT text style.
    ''' </summary>
    Public Function CreateTable(ByVal pt As Point3d, ByVal contents As String, ByVal header As String, ByVal title As String, ByVal keypath As String, Optional ByVal stt As Boolean = True, Optional ByVal dtb As Database = Nothing, Optional ByVal merge As Int32 = 0, Optional ByVal xdatas As List(Of ResultBuffer) = Nothing) As DBObjectCollection
        Dim doc = Acadapp.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        If dtb Is Nothing Then dtb = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase

        Dim chieucao As Double = 200
        ' An empty or zero box keeps 200; any other value below 0.1 gives a text height of 0.1.
        If MyCommands.taodamwpf.tbChieuCao.Text.ToDouble(0) > 0 Then chieucao = System.Math.Max(0.1, MyCommands.taodamwpf.tbChieuCao.Text.ToDouble(0))
        ' Cells use the S.STEXT style when Tbls.Search finds it and otherwise keep their default
        ' style.
        Dim stextid = Tbls.Search(dtb, "S.STEXT", Tbls.TBType.TextStyle)
        Dim dbos As New DBObjectCollection

        Dim contents_splits = ((If(header <> "", header & vbLf, "") & contents).Split(vbLf))
        ' The Nothing placeholder shifts the list so that xdatas(r) matches row r, where row 0 is
        ' the header; the caller's list is changed in place.
        If Not String.IsNullOrEmpty(header) AndAlso xdatas.IsNN Then xdatas.Insert(0, Nothing)
        Dim contents_cols = If(header <> "", header.Split(vbTab), contents_splits(0).Split(vbTab))
        Dim contents_rows = contents_splits.Length
        ' When stt is set, one column more than the header count holds the STT numbers. Values
        ' beyond this count are skipped.
        Dim contents_cols_auto_len = contents_cols.Length + If(stt, 1, 0)

        Dim dbtxt_array(contents_rows - 1, contents_cols_auto_len - 1) As DBText
        Dim clx As New DoubleCollection
        Dim cly As New DoubleCollection

        ' Row height and the column width unit are both 2.5 times the text height, and every
        ' column starts one unit wide.
        Dim roww As Double = 2.5 * chieucao
        Dim rowy As Double = 2.5 * chieucao
        For i As Int32 = 0 To contents_cols_auto_len - 1
            clx.Add(rowy)
        Next
        Dim xgaps As New DoubleCollection
        Dim ygaps2 As New DoubleCollection
        For i As Int32 = 0 To contents_rows - 1 : xgaps.Add(roww) : Next
        For i As Int32 = 0 To contents_rows - 1 : ygaps2.Add(roww) : Next

        ' After the running sum and the leading 0, ygaps2(r) is the distance from pt down to the
        ' top of row r. Example: three rows at chieucao 200 give 0, 500, 1000, 1500, where the
        ' last value is the bottom edge.
        For r As Int32 = 1 To contents_rows - 1
            ygaps2(r) += ygaps2(r - 1)
        Next
        ygaps2.Insert(0, 0)

        For r As Int32 = 0 To contents_rows - 1
            ' Row 0 gets "STT" and row r gets r formatted "00", so the header row, or the first
            ' content row when there is no header, carries the label.
            If stt Then contents_splits(r) = (If(r = 0, "STT" & vbTab, r.ToString("00") & vbTab)) & contents_splits(r)
            Dim contents_vals = contents_splits(r).Split(vbTab)
            For c As Int32 = 0 To contents_cols_auto_len - 1
                ' Empty cells get no DBText and stay Nothing, which later suppresses their
                ' placement and, in row 0, their column divider.
                If c >= contents_vals.Length OrElse contents_vals(c) = "" Then Continue For
                Dim t = New DBText
                'Ghi tên font
                If stextid <> ObjectId.Null Then t.TextStyleId = stextid
                Tbls.SetLayer(t, LA_TEXT)
                t.ColorIndex = 256

                ' Each text in row r carries that row's ResultBuffer when the list has one at
                ' index r.
                If xdatas.IsNN AndAlso xdatas.Count > r AndAlso xdatas(r).IsNN() Then t.XData = xdatas(r)
                ' Every cell value, plain text included, goes through a Field, and the evaluated
                ' field supplies the displayed text.
                Dim fld As New Field(contents_vals(c))
                fld.Evaluate()
                t.SetField(fld)

                t.Height = chieucao

                ' Width is measured after the height is set, because the column sizing below
                ' depends on the final glyph size.
                Dim w = t.Bounds.Value.Width()

                t.Position = pt
                ' A column grows to the next whole unit that covers 1.3 times its widest text.
                ' Example: unit 500, width 1000, so 1300/500 = 2.6, rounded up to 3, giving 1500.
                If clx(c) < w * 1.3 Then clx(c) = Math.Ceiling(1.3 * w / rowy) * rowy
                dbtxt_array(r, c) = t

            Next
        Next
        For i As Int32 = 0 To contents_cols_auto_len - 1
            cly.Add(clx(i))
        Next
        ' After the running sum and the leading 0, cly(c) is the left edge of column c and
        ' cly(contents_cols_auto_len) is the full table width.
        For r As Int32 = 1 To contents_cols_auto_len - 1
            cly(r) += cly(r - 1)
        Next
        cly.Insert(0, 0)

        ' Draw Horizontal Line
        For r As Int32 = 0 To contents_rows - 1
            ' Top edge of row r, spanning the full width unless shortened by merge.
            Dim l = New Line(New Point3d(pt.X, pt.Y - ygaps2(r), 0), New Point3d(pt.X + cly(contents_cols_auto_len), pt.Y - ygaps2(r), 0))
            Tbls.SetLayer(l, LA_KHAC)
            l.ColorIndex = 256

            ' Example: merge 2 on a row from index 2 onward with an empty first cell starts the
            ' line at cly(2), leaving the first two columns open to the row above. Rows 0 and 1
            ' are never shortened.
            If merge > 0 AndAlso r > 1 AndAlso dbtxt_array(r, 0) Is Nothing Then l.StartPoint = l.StartPoint.Move(cly(merge), 0, 0)

            dbos.Add(l)
            'Viết tên
            If r = 0 Then

                If title <> "" Then
                    Dim t As New DBText()
                    t.Height = chieucao * 1.5
                    t.TextString = title
                    If stextid <> ObjectId.Null Then t.TextStyleId = stextid
                    Tbls.SetLayer(t, LA_TEXT)
                    t.ColorIndex = 256

                    Dim w = t.Bounds.Value.Width()
                    Dim h = t.Bounds.Value.Height()

                    ' The title is centred horizontally over the table, one title-text height
                    ' above the top line, and is aligned on that centre point.
                    Dim up As New Point3d(pt.X + 0.5 * cly(contents_cols_auto_len), pt.Y + h, 0)
                    Dim lo As New Point3d(up.X - 0.5 * w, up.Y - 0.5 * h, 0)

                    t.Position = up
                    t.VerticalMode = TextVerticalMode.TextVerticalMid
                    t.HorizontalMode = TextHorizontalMode.TextCenter
                    t.Position = lo
                    t.AlignmentPoint = up
                    dbos.Add(t)
                End If

                ' The right border and the bottom border are drawn once, while handling row 0,
                ' using the full width and total height.
                l = New Line(New Point3d(pt.X + cly(contents_cols_auto_len), pt.Y, 0), New Point3d(pt.X + cly(contents_cols_auto_len), pt.Y - ygaps2(contents_rows), 0))
                Tbls.SetLayer(l, LA_KHAC)
                l.ColorIndex = 256
                dbos.Add(l)

                l = New Line(New Point3d(pt.X, pt.Y - ygaps2(contents_rows), 0), New Point3d(pt.X + cly(contents_cols_auto_len), pt.Y - ygaps2(contents_rows), 0))
                Tbls.SetLayer(l, LA_KHAC)
                l.ColorIndex = 256
                dbos.Add(l)
            End If
            For c As Int32 = 0 To contents_cols_auto_len - 1
                If dbtxt_array(r, c) Is Nothing Then Continue For
                Dim dbtxt = dbtxt_array(r, c)
                Dim w = dbtxt.Bounds.Value.Width()
                Dim h = dbtxt.Bounds.Value.Height()

                Dim t As Point3d = pt

                Dim d As Point3d = pt
                dbtxt.VerticalMode = TextVerticalMode.TextVerticalMid
                Dim number_value As Double = 0
                ' Column 0 is centred when its header cell exists and either stt is set or that
                ' cell reads STT or ORDER (any case); the double negation reduces to that.
                If (r = 0 AndAlso header <> "") OrElse
                    (c = 0 AndAlso dbtxt_array(0, c) IsNot Nothing AndAlso
                        (
                        Not (Not stt AndAlso dbtxt_array(0, c).TextString.ToUpper() <> "STT") OrElse
                        dbtxt_array(0, c).TextString.ToUpper() = "ORDER"
                        )
                    ) Then
                    dbtxt.HorizontalMode = TextHorizontalMode.TextCenter
                    ' Centred text is anchored at the middle of the cell.
                    d = New Point3d(pt.X + cly(c) + 0.5 * clx(c), pt.Y - ygaps2(r) - 0.5 * xgaps(r), 0)
                    t = New Point3d(d.X - 0.5 * w, d.Y - 0.5 * h, 0)
                ElseIf Double.TryParse(dbtxt.TextString, number_value) Then
                    dbtxt.HorizontalMode = TextHorizontalMode.TextRight
                    ' Text that Double.TryParse accepts is right-aligned at 90% of the column
                    ' width.
                    d = New Point3d(pt.X + cly(c) + 0.9 * clx(c), pt.Y - ygaps2(r) - 0.5 * xgaps(r), 0)
                    t = New Point3d(d.X - w, d.Y - 0.5 * h, 0)
                Else
                    dbtxt.HorizontalMode = TextHorizontalMode.TextLeft
                    ' Other text is left-aligned at 10% of the column width, so a margin separates
                    ' it from the divider.
                    d = New Point3d(pt.X + cly(c) + 0.1 * clx(c), pt.Y - ygaps2(r) - 0.5 * xgaps(r), 0)
                    t = New Point3d(d.X, d.Y - 0.5 * h, 0)
                End If

                ' Both points are set: the alignment point governs justified text, and Position
                ' holds the matching lower-left estimate from the measured bounds.
                dbtxt.Position = t
                dbtxt.AlignmentPoint = d

                If r = 0 Then
                    ' A column's left divider is drawn only when row 0 has text in that column, so
                    ' an empty header cell leaves no line at that edge, and no left border is
                    ' drawn when cell (0,0) is empty.
                    l = New Line(New Point3d(pt.X + cly(c), pt.Y, 0), New Point3d(pt.X + cly(c), pt.Y - ygaps2(contents_rows), 0))
                    Tbls.SetLayer(l, LA_KHAC)
                    l.ColorIndex = 256
                    dbos.Add(l)
                End If
                dbos.Add(dbtxt_array(r, c))
            Next
        Next

        Return dbos
    End Function
    ''' <summary>
    ''' This variant uses the current text style and layer with no XData or title. It can sort the
    ''' body rows on one column and hands back the final cell text, in drawn order, through
    ''' retcontents.
    ''' </summary>
    Public Function CreateTable(ByVal pt As Point3d, ByVal contents As String, ByRef retcontents As String, ByVal header As String, Optional ByVal sort As Int32 = 1, Optional ByVal textsize As Double = 1, Optional ByVal stt As Boolean = True) As DBObjectCollection
        Dim allcontents As String = ""
        Dim doc = Acadapp.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        Dim dbos As New DBObjectCollection

        Dim contents_splits = ((If(header <> "", header & vbLf, "") & contents).Split(vbLf))
        Dim contents_cols = If(header <> "", header.Split(vbTab), contents_splits(0).Split(vbTab))
        Dim contents_rows = contents_splits.Length
        Dim contents_cols_auto_len = contents_cols.Length + If(stt, 1, 0)

        Dim dbtxt_array(contents_rows - 1, contents_cols_auto_len - 1) As DBText
        Dim clx As New DoubleCollection
        Dim cly As New DoubleCollection

        ' In this variant rows are 2 units tall and the column unit is 2.5 units of textsize, the
        ' reverse of the first overload's naming.
        Dim rowy As Double = 2 * textsize
        Dim roww As Double = 2.5 * textsize
        For i As Int32 = 0 To contents_cols_auto_len - 1
            clx.Add(roww)
        Next
        Dim xgaps As New DoubleCollection
        Dim ygaps2 As New DoubleCollection
        For i As Int32 = 0 To contents_rows - 1 : xgaps.Add(rowy) : Next
        For i As Int32 = 0 To contents_rows - 1 : ygaps2.Add(rowy) : Next

        For r As Int32 = 1 To contents_rows - 1
            ygaps2(r) += ygaps2(r - 1)
        Next
        ygaps2.Insert(0, 0)

        For r As Int32 = 0 To contents_rows - 1
            If stt Then contents_splits(r) = (If(r = 0, "STT" & vbTab, r.ToString("00") & vbTab)) & contents_splits(r)
            Dim contents_vals = contents_splits(r).Split(vbTab)
            For c As Int32 = 0 To contents_cols_auto_len - 1
                If c >= contents_vals.Length OrElse contents_vals(c) = "" Then Continue For
                Dim t = New DBText
                ' Style and layer come from the current drawing settings through Tbls rather than
                ' from fixed names.
                t.TextStyleId = Tbls.CurrentTextStyleId()
                t.LayerId = Tbls.CurrentLayerId()

                Dim fld As New Field(contents_vals(c))
                fld.Evaluate()
                t.SetField(fld)

                t.Height = textsize

                Dim w = t.Bounds.Value.Width()
                Dim h = t.Bounds.Value.Height()

                t.Position = pt
                If clx(c) < w * 1.3 Then clx(c) = Math.Ceiling(1.3 * w / roww) * roww
                dbtxt_array(r, c) = t

            Next
        Next
        For i As Int32 = 0 To contents_cols_auto_len - 1
            cly.Add(clx(i))
        Next
        For r As Int32 = 1 To contents_cols_auto_len - 1
            cly(r) += cly(r - 1)
        Next
        cly.Insert(0, 0)

        ' Sort Table
        If sort > 0 AndAlso sort < contents_cols_auto_len Then
            For r As Int32 = 1 To contents_rows - 1 - 1
                If dbtxt_array(r, sort) Is Nothing Then Continue For
                For n As Int32 = r + 1 To contents_rows - 1
                    If dbtxt_array(n, sort) Is Nothing Then Continue For
                    ' String.Compare is culture-sensitive and swaps on equal keys too, which
                    ' leaves the body in ascending order of the sort column's text. Rows whose key
                    ' cell is empty are skipped entirely.
                    If String.Compare(dbtxt_array(r, sort).TextString, dbtxt_array(n, sort).TextString) >= 0 Then
                        ' With stt on the loop starts at column 1, so column 0 is never swapped and
                        ' the STT numbers stay in order 01, 02… after sorting. Each swap moves all
                        ' other cells of the row together.
                        For k As Int32 = If(stt, 1, 0) To contents_cols_auto_len - 1
                            Dim c = dbtxt_array(r, k)
                            dbtxt_array(r, k) = dbtxt_array(n, k)
                            dbtxt_array(n, k) = c
                        Next
                    End If
                Next
            Next
        End If

        For r As Int32 = 0 To contents_rows - 1
            Dim retcontent = ""

            Dim c As Int32

            Dim l = New Line(New Point3d(pt.X, pt.Y - ygaps2(r), 0), New Point3d(pt.X + cly(contents_cols_auto_len), pt.Y - ygaps2(r), 0))
            dbos.Add(l)

            If r = 0 Then
                l = New Line(New Point3d(pt.X + cly(contents_cols_auto_len), pt.Y, 0), New Point3d(pt.X + cly(contents_cols_auto_len), pt.Y - ygaps2(contents_rows), 0))
                dbos.Add(l)

                l = New Line(New Point3d(pt.X, pt.Y - ygaps2(contents_rows), 0), New Point3d(pt.X + cly(contents_cols_auto_len), pt.Y - ygaps2(contents_rows), 0))
                dbos.Add(l)
            End If
            For c = 0 To contents_cols_auto_len - 1
                If dbtxt_array(r, c) Is Nothing Then Continue For
                Dim dbtxt = dbtxt_array(r, c)
                Dim w = dbtxt.Bounds.Value.Width()
                Dim h = dbtxt.Bounds.Value.Height()

                Dim t As Point3d = pt

                Dim d As Point3d = pt
                dbtxt.VerticalMode = TextVerticalMode.TextVerticalMid
                Dim number_value As Double = 0
                If (r = 0 AndAlso header <> "") OrElse
                    (c = 0 AndAlso dbtxt_array(0, c) IsNot Nothing AndAlso
                        (
                        Not (Not stt AndAlso dbtxt_array(0, c).TextString.ToUpper() <> "STT") OrElse
                        dbtxt_array(0, c).TextString.ToUpper() = "ORDER"
                        )
                    ) Then
                    dbtxt.HorizontalMode = TextHorizontalMode.TextCenter
                    d = New Point3d(pt.X + cly(c) + 0.5 * clx(c), pt.Y - ygaps2(r) - 0.5 * xgaps(r), 0)
                    t = New Point3d(d.X - 0.5 * w, d.Y - 0.5 * h, 0)
                ElseIf Double.TryParse(dbtxt.TextString, number_value) Then
                    dbtxt.HorizontalMode = TextHorizontalMode.TextRight
                    d = New Point3d(pt.X + cly(c) + 0.9 * clx(c), pt.Y - ygaps2(r) - 0.5 * xgaps(r), 0)
                    t = New Point3d(d.X - w, d.Y - 0.5 * h, 0)
                Else
                    dbtxt.HorizontalMode = TextHorizontalMode.TextLeft
                    d = New Point3d(pt.X + cly(c) + 0.1 * clx(c), pt.Y - ygaps2(r) - 0.5 * xgaps(r), 0)
                    t = New Point3d(d.X, d.Y - 0.5 * h, 0)
                End If

                dbtxt.Position = t
                dbtxt.AlignmentPoint = d

                If r = 0 Then

                    l = New Line(New Point3d(pt.X + cly(c), pt.Y, 0), New Point3d(pt.X + cly(c), pt.Y - ygaps2(contents_rows), 0))
                    dbos.Add(l)
                End If
                dbos.Add(dbtxt_array(r, c))
                ' Only non-empty cells are joined, so a row with a blank cell yields fewer
                ' tab-separated values than the table has columns.
                retcontent &= If(retcontent = "", "", vbTab) & dbtxt.TextString
            Next
            allcontents &= If(allcontents = "", "", vbLf) & retcontent
        Next

        ' retcontents follows the sorted order and includes the header row and the STT numbers.
        retcontents = allcontents
        Return dbos
    End Function

    ''' <summary>
    ''' Works inside the caller's transaction, which must be on the working database and be
    ''' committed by the caller. Every text is added to the current space immediately. An STT column
    ''' is always added.
    ''' </summary>
    Public Function CreateFieldsTable(ByVal tr As Transaction, ByVal pt As Point3d, ByVal contents As String, ByVal header As String, Optional ByVal textsize As Double = 1) As DBObjectCollection
        Dim doc = Acadapp.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim ms = TryCast(tr.GetObject(Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

        Dim cac_o As DBObjectCollection = New DBObjectCollection

        Dim splits_row = (If(header <> "", header & vbLf, "") & contents).Split(vbLf)
        Dim splits_col = If(header <> "", header.Split(vbTab), splits_row(0).Split(vbTab))
        Dim row = splits_row.Length
        Dim col = splits_col.Length + 1

        Dim dbtxt_array(row - 1, col - 1) As DBText
        Dim clx As New DoubleCollection
        Dim cly As New DoubleCollection

        Dim rowy = 2 * textsize
        Dim roww = 2.5 * textsize
        For i As Int32 = 0 To col - 1 : clx.Add(roww) : Next
        Dim xgaps As New DoubleCollection
        Dim ygaps2 As New DoubleCollection
        For i As Int32 = 0 To row - 1 : xgaps.Add(rowy) : Next
        For i As Int32 = 0 To row - 1 : ygaps2.Add(rowy) : Next

        For r As Int32 = 1 To row - 1
            ygaps2(r) += ygaps2(r - 1)
        Next
        ygaps2.Insert(0, 0)

        For r As Int32 = 0 To row - 1
            splits_row(r) = (If(r = 0, "STT", r.ToString("00"))) & vbTab & splits_row(r)
            Dim splits_col_2 = splits_row(r).Split(vbTab)
            For c As Int32 = 0 To col - 1
                If c >= splits_col_2.Length OrElse splits_col_2(c) = "" Then Continue For
                Dim t = New DBText

                ' Each text is appended before its field is set, so the field is attached to a
                ' database-resident object and then registered with tr.
                ms.AppendEntity(t)
                tr.AddNewlyCreatedDBObject(t, True)

                Dim f As New Field(splits_col_2(c))
                f.Evaluate()
                t.SetField(f)
                tr.AddNewlyCreatedDBObject(f, True)

                t.Height = textsize

                Dim w = t.Bounds.Value.Width()

                t.Position = pt
                If clx(c) < w * 1.3 Then clx(c) = Math.Ceiling(1.3 * w / roww) * roww
                dbtxt_array(r, c) = t

            Next
        Next
        For i As Int32 = 0 To col - 1
            cly.Add(clx(i))
        Next

        For r As Int32 = 1 To col - 1
            cly(r) += cly(r - 1)
        Next
        cly.Insert(0, 0)

        For r As Int32 = 0 To row - 1
            Dim l = New Line(New Point3d(pt.X, pt.Y - ygaps2(r), 0), New Point3d(pt.X + cly(col), pt.Y - ygaps2(r), 0))
            cac_o.Add(l)
            If r = 0 Then
                l = New Line(New Point3d(pt.X + cly(col), pt.Y, 0), New Point3d(pt.X + cly(col), pt.Y - ygaps2(row), 0))
                cac_o.Add(l)

                l = New Line(New Point3d(pt.X, pt.Y - ygaps2(row), 0), New Point3d(pt.X + cly(col), pt.Y - ygaps2(row), 0))
                cac_o.Add(l)
            End If
            For c As Int32 = 0 To col - 1
                If dbtxt_array(r, c) Is Nothing Then Continue For
                Dim dbtxt = dbtxt_array(r, c)
                Dim w = dbtxt.Bounds.Value.Width()
                Dim h = dbtxt.Bounds.Value.Height()

                Dim t As Point3d = pt

                Dim d As Point3d = pt
                dbtxt.VerticalMode = TextVerticalMode.TextVerticalMid
                Dim number_value As Double = 0
                ' The whole header row and the whole STT column are centred here, with no test of
                ' their content.
                If r = 0 OrElse c = 0 Then
                    dbtxt.HorizontalMode = TextHorizontalMode.TextCenter
                    d = New Point3d(pt.X + cly(c) + 0.5 * clx(c), pt.Y - ygaps2(r) - 0.5 * xgaps(r), 0)
                    t = New Point3d(d.X - 0.5 * w, d.Y - 0.5 * h, 0)
                ElseIf Double.TryParse(dbtxt.TextString, number_value) Then
                    dbtxt.HorizontalMode = TextHorizontalMode.TextRight
                    d = New Point3d(pt.X + cly(c) + 0.9 * clx(c), pt.Y - ygaps2(r) - 0.5 * xgaps(r), 0)
                    t = New Point3d(d.X - w, d.Y - 0.5 * h, 0)
                Else
                    dbtxt.HorizontalMode = TextHorizontalMode.TextLeft
                    d = New Point3d(pt.X + cly(c) + 0.1 * clx(c), pt.Y - ygaps2(r) - 0.5 * xgaps(r), 0)
                    t = New Point3d(d.X, d.Y - 0.5 * h, 0)
                End If
                dbtxt.Position = t
                dbtxt.AlignmentPoint = d

                If r = 0 Then
                    l = New Line(New Point3d(pt.X + cly(c), pt.Y, 0), New Point3d(pt.X + cly(c), pt.Y - ygaps2(row), 0))
                    cac_o.Add(l)
                End If

            Next
        Next

        ' cac_o holds only the grid lines, which are appended now. The texts are already in the
        ' space and are not part of the returned collection.
        For Each ent As Autodesk.AutoCAD.DatabaseServices.DBObject In cac_o
            ms.AppendEntity(TryCast(ent, Entity))
            tr.AddNewlyCreatedDBObject(ent, True)
        Next

        Return cac_o
    End Function

End Module
End Namespace

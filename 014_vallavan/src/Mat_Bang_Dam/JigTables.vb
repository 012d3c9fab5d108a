' Builds tables from tab-separated text, where lines are split on line feeds and fields on tabs,
' either as one native Table entity or as a set of DBText and Line entities. InsertTableGetPoint
' builds the line-and-text version at the origin as a drag preview and disposes it. After the user
' picks a point, it rebuilds the table there and appends it to the current space. The CreateTable
' overloads and CreateFieldsTable share one layout scheme: measure each text, widen columns in
' whole steps of a base width, and turn row and column sizes into running offsets. They then place
' border lines and aligned texts from those offsets. With numbering on, a column is put in front
' holding "STT" in the first row and 01, 02, ... below.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.ApplicationServices

Namespace Mat_bang_dam
Module JigTables
    ''' <summary>
    ''' Returns the drag status. Only OK writes to the drawing and only Keyword changes kw, so on
    ''' cancel kw keeps the caller's value. The other arguments go straight to CreateTable for both
    ''' the preview and the final build.
    ''' </summary>
    Public Function InsertTableGetPoint(contents As String, header As String, title As String, ByRef kw As String, KeyPath As String, Optional stt As Boolean = True, Optional merge As Integer = 0) As PromptStatus
        Dim db As Database = HostApplicationServices.WorkingDatabase()
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' The preview is built at the origin and handed to the jig. Its entities never enter a
        ' database, so they are disposed after the drag and a fresh set is built at the picked
        ' point.
        Dim collection As DBObjectCollection = CreateTable(New Point3d(0, 0, 0), contents, header, title, KeyPath, stt, Nothing, merge)
        Dim ppo As New JigPromptPointOptions(vbLf & "Xác định điểm đặt")

        Dim ssjj As New InsertTalbeJig(ppo, collection)
        Dim pr As PromptResult = ed.Drag(ssjj)
        Dim rs As PromptStatus = pr.Status
        ' The preview set is released here before the variable is reused for the real entities.
        For Each obj As DBObject In collection
            obj.Dispose()
        Next

        If rs = PromptStatus.OK Then
            ' The document is locked before the current space is opened for write. Nothing reaches
            ' the drawing unless Commit runs.
            Using Curs.Document.LockDocument()
                Using tr As Transaction = db.TransactionManager.StartTransaction()
                    Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    ' DragPoint becomes the top-left corner of the grid, since CreateTable offsets
                    ' rows downward and columns rightward from pt.
                    collection = CreateTable(ssjj.DragPoint, contents, header, title, KeyPath, stt, Nothing, merge)
                    For Each obj As DBObject In collection
                        ' CreateTable returns only Line and DBText objects, so each cast here
                        ' yields an entity.
                        Dim ent As Entity = TryCast(obj, Entity)
                        btr.AppendEntity(ent)
                        tr.AddNewlyCreatedDBObject(ent, True)
                    Next
                    tr.Commit()
                End Using
            End Using
        ElseIf rs = PromptStatus.Keyword Then
            kw = pr.StringResult
        End If

        Return rs
    End Function

    ''' <summary>
    ''' Builds a native Table at pt without adding it to any database, so the caller must append or
    ''' dispose it. Unlike CreateTable, the title here becomes row 0 of the grid, followed by the
    ''' header row and then the content rows.
    ''' </summary>
    Public Function CreateRealTable(pt As Point3d, contents As String, header As String, title As String, keypath As String, Optional stt As Boolean = True, Optional merge As Integer = 0) As Table
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor
        Dim textsize As Double = 200
        ' Text height comes from the dialog's height box and stays 200 unless that value exceeds
        ' 0.001. Row heights and column widths below are all multiples of it.
        If Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0) > 0.001 Then textsize = Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0)
        ' An empty title or header adds no line. Every other line-feed piece becomes a row,
        ' including an empty one after a trailing line feed.
        Dim arrLines = $"{If(title <> "", title & vbLf, "")}{If(header <> "", header & vbLf, "")}{contents}".Split({vbLf}, StringSplitOptions.None)
        ' The column count comes from the header fields. Without a header it comes from the first
        ' line, which is the title when one is given. Lines with more fields than that are cut off
        ' at cols.
        Dim arrLine = If(header <> "", header.Split({vbTab}, StringSplitOptions.None), arrLines(0).Split({vbTab}, StringSplitOptions.None))
        Dim rows As Integer = arrLines.Length
        Dim cols As Integer = arrLine.Length + If(stt, 1, 0)
        ' mergerow is the header row's index: -1 without a header, 0 when the header comes first,
        ' 1 when a title precedes it.
        Dim mergerow As Integer = If(header = "", -1, If(title = "", 0, 1)) 'dong vat tu
        Dim ctable As New Table
        ctable.Position = pt
        ctable.TableStyle = db.Tablestyle
        ' Every row starts at 3 text heights. The title row is raised to 4 and, in the loop, the
        ' header row to 6. With text size 200 that gives 600, 800 and 1200.
        ctable.SetSize(rows, cols)
        ctable.SetRowHeight(3 * textsize)
        If title <> "" Then ctable.Rows(0).Height = 4 * textsize
        ' collen holds, per column, a character-count measure of its longest counted text,
        ' starting at 0.
        Dim collen As New DoubleCollection()
        For i As Integer = 0 To cols - 1
            collen.Add(0)
        Next
        ' The STT column starts below the title row, when there is one.
        Dim sttFirstRow As Integer = If(title <> "", 1, 0)
        For row As Integer = 0 To rows - 1
            ' With stt, the first row after the title gets "STT" and later rows get 01, 02, ...
            ' counted from there. Prefixing the line shifts every field one column right. With
            ' title and header present, row 3 gets "02". Without a header, the first content line
            ' is the one labeled STT.
            If stt AndAlso row >= sttFirstRow Then arrLines(row) = If(row = sttFirstRow, "STT" & vbTab, (row - sttFirstRow).ToString("00") & vbTab) & arrLines(row)
            Dim arr = arrLines(row).Split({vbTab}, StringSplitOptions.None)
            If row = mergerow Then ctable.Rows(row).Height = 6 * textsize
            Dim col As Integer = 0
            ' Cells past cols or past the fields on the line are left untouched, so short lines
            ' leave trailing cells empty.
            While col < cols AndAlso col < arr.Length
                ctable.Cells(row, col).TextHeight = textsize
                ctable.Cells(row, col).TextString = arr(col)
                If title = "" OrElse row <> 0 Then
                    If collen(col) < arr(col).Length Then
                        ' Widths are tracked for every row except the title row.
                        ' Header text counts at 0.15 of its length so long headings barely widen a
                        ' column; a 20-character heading stores 3.
                        collen(col) = arr(col).Length * If(row = mergerow, 0.15, 1)
                    End If
                End If
                ' Header cells and values Maths.IsInteger accepts are centered, other values
                ' Maths.IsDouble accepts are right-aligned, and the rest is left-aligned. The
                ' tests run in that order.
                If mergerow = row OrElse Maths.IsInteger(arr(col)) Then
                    ctable.Cells(row, col).Alignment = CellAlignment.MiddleCenter
                ElseIf Maths.IsDouble(arr(col)) Then
                    ctable.Cells(row, col).Alignment = CellAlignment.MiddleRight
                Else
                    ctable.Cells(row, col).Alignment = CellAlignment.MiddleLeft
                End If
                col += 1
            End While
        Next
        ' Both the 1.5 factor and the 10-height floor are in text heights, so columns scale with
        ' the dialog's text size.
        For col As Integer = 0 To cols - 1
            ' Width is 1.5 text heights per character, never under 10 heights. With text size 200
            ' and a 12-character longest cell: ceil(18) x 200 = 3600. A column with no text
            ' is 2000.
            ctable.Columns(col).Width = Math.Max(10 * textsize, Math.Ceiling(collen(col) * 1.5) * textsize)
        Next

        ' The loop gave the title cell an alignment by its content; this resets it to centered.
        If title <> "" Then ctable.Cells(0, 0).Alignment = CellAlignment.MiddleCenter

        ' GenerateLayout applies the sizes and texts set above before the table is returned.
        ctable.GenerateLayout()
        Return ctable
    End Function

    ''' <summary>
    ''' Returns unattached Line and DBText entities for a grid whose top-left corner is pt, with the
    ''' title drawn above the grid rather than in it. dtb only selects where layer "0" and style
    ''' "S.STEXT" are looked up, and nothing is added to it.
    ''' </summary>
    Public Function CreateTable(pt As Point3d, contents As String, header As String, title As String, keypath As String, Optional stt As Boolean = True, Optional dtb As Database = Nothing, Optional merge As Integer = 0) As DBObjectCollection
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        If dtb Is Nothing Then dtb = HostApplicationServices.WorkingDatabase
        Dim textsize As Double = 200
        ' Text height comes from the dialog box, floored at 0.1; it stays 200 when the box is empty or zero.
        If Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0) > 0 Then textsize = Math.Max(0.1, Maths.ToDouble(MyCommands.taodamwpf.tbChieuCao.Text, 0))
        ' A null text style id leaves each text on its default style, while the layer id is
        ' assigned as returned.
        Dim layer As ObjectId = Tbls.Search(dtb, "0", Tbls.TBType.Layer)
        Dim textstyle As ObjectId = Tbls.Search(dtb, "S.STEXT", Tbls.TBType.TextStyle)
        Dim collection As New DBObjectCollection
        ' Only header and contents form rows here. A trailing line feed in contents adds an empty
        ' row that still gets a number and a line.
        Dim arrLines = $"{If(header <> "", header & vbLf, "")}{contents}".Split({vbLf}, StringSplitOptions.None)
        Dim arrLine = If(header <> "", header.Split({vbTab}, StringSplitOptions.None), arrLines(0).Split({vbTab}, StringSplitOptions.None))
        Dim rows As Integer = arrLines.Length
        ' With stt, one column more than the header fields, to leave room for the row number column.
        Dim cols As Integer = arrLine.Length + If(stt, 1, 0)
        ' ArrTexts holds one text per cell, Nothing where the field is missing or empty. Every
        ' later step skips Nothing cells.
        Dim ArrTexts(rows - 1, cols - 1) As DBText
        Dim ColCollen As New DoubleCollection()
        Dim ListHeader_ColPos As New DoubleCollection()
        ' Base row height and base column width are both 2.5 text heights. Columns only widen in
        ' whole multiples of ColWidth.
        Dim HD_RowHight As Double = 2.5 * textsize, ColWidth As Double = 2.5 * textsize
        For i As Integer = 0 To cols - 1
            ColCollen.Add(ColWidth)
        Next
        Dim RowCollen As New DoubleCollection()
        Dim ListHeader_RowPos As New DoubleCollection()
        For i As Integer = 0 To rows - 1
            RowCollen.Add(HD_RowHight)
        Next
        ' ListHeader_RowPos becomes running sums with 0 put in front. Entry r is the top of row r
        ' below pt and entry rows is the full height. With text size 200 and 3 rows: 0, 500, 1000,
        ' 1500.
        For i As Integer = 0 To rows - 1
            ListHeader_RowPos.Add(HD_RowHight)
        Next
        For i As Integer = 1 To rows - 1
            ListHeader_RowPos(i) += ListHeader_RowPos(i - 1)
        Next
        ListHeader_RowPos.Insert(0, 0)

        For row As Integer = 0 To rows - 1
            ' Numbers count from the header: row 0 gets STT and row 1 gets 01. Without a header,
            ' the first content line is labeled STT instead of numbered.
            If stt Then arrLines(row) = If(row = 0, "STT" & vbTab, row.ToString("00") & vbTab) & arrLines(row)
            Dim arr = arrLines(row).Split({vbTab}, StringSplitOptions.None)
            For col As Integer = 0 To cols - 1
                If col >= arr.Length Then Continue For
                If arr(col) = "" Then Continue For
                Dim ObjT As New DBText
                If textstyle <> ObjectId.Null Then ObjT.TextStyleId = textstyle
                ObjT.LayerId = layer
                ObjT.ColorIndex = 256
                ' Each cell text goes through a Field, so field codes in it are evaluated. The
                ' height is set after that, and the width is then read from the text's bounds.
                Dim fld As New Field(arr(col))
                fld.Evaluate()
                ObjT.SetField(fld)
                ObjT.Height = textsize ' vẽ chiều cao chữ
                Dim ChieuDaiKyTu As Double = ObjT.Bounds.Value.Width
                ObjT.Position = pt
                ' A column widens when the text plus a 30% margin does not fit, rounded up to
                ' whole base widths. With text size 200 (base 500) and a text 1000 wide: 1.3 x
                ' 1000 / 500 = 2.6, rounded up to 3, so the column becomes 1500.
                If ColCollen(col) < ChieuDaiKyTu * 1.3 Then
                    ColCollen(col) = Math.Ceiling(1.3 * ChieuDaiKyTu / ColWidth) * ColWidth 'tang the rong cot
                End If
                ArrTexts(row, col) = ObjT
            Next
        Next
        ' Column offsets are built the same way as row offsets. ListHeader_ColPos(col) is the left
        ' edge of col and ListHeader_ColPos(cols) is the total width.
        For col As Integer = 0 To cols - 1
            ListHeader_ColPos.Add(ColCollen(col))
        Next

        For col As Integer = 1 To cols - 1
            ListHeader_ColPos(col) += ListHeader_ColPos(col - 1)
        Next
        ListHeader_ColPos.Insert(0, 0)
        For row As Integer = 0 To rows - 1
            ' Each row gets the horizontal line at its top edge, across the full width.
            Dim myLine As New Line(New Point3d(pt.X, pt.Y - ListHeader_RowPos(row), 0), New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y - ListHeader_RowPos(row), 0))
            myLine.LayerId = layer
            myLine.ColorIndex = 7
            ' From row 2 on, when merge is set, a row whose first cell is empty starts its top
            ' line at the left edge of column merge. The first merge columns then read as one
            ' block with the row above; merge 2 starts the line at ListHeader_ColPos(2).
            If merge > 0 AndAlso row > 1 AndAlso ArrTexts(row, 0) Is Nothing Then myLine.StartPoint = myLine.StartPoint.Move(ListHeader_ColPos(merge), 0, 0)
            collection.Add(myLine)
            If row = 0 Then
                ' The title is centered over the full width, one text height above pt and outside
                ' the grid. Centered DBText is placed by AlignmentPoint, so both points are set.
                If title <> "" Then
                    Dim TitleText As New DBText
                    TitleText.Height = textsize
                    TitleText.TextString = title
                    If textstyle <> ObjectId.Null Then TitleText.TextStyleId = textstyle
                    TitleText.LayerId = layer
                    TitleText.ColorIndex = 256
                    Dim TitleDai As Double = TitleText.Bounds.Value.Width
                    Dim TitleCao As Double = TitleText.Bounds.Value.Height
                    Dim TitleDau As New Point3d(pt.X + 0.5 * ListHeader_ColPos(cols), pt.Y + TitleCao, 0)
                    Dim TitlePoint2 As New Point3d(TitleDau.X - 0.5 * TitleDai, TitleDau.Y - 0.5 * TitleCao, 0)
                    TitleText.Position = TitleDau
                    TitleText.VerticalMode = TextVerticalMode.TextVerticalMid
                    TitleText.HorizontalMode = TextHorizontalMode.TextCenter
                    TitleText.Position = TitlePoint2
                    TitleText.AlignmentPoint = TitleDau
                    collection.Add(TitleText)
                End If
                ' The right and bottom borders are drawn once, during row 0, from the final
                ' offsets.
                myLine = New Line(New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y, 0), New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y - ListHeader_RowPos(rows), 0))
                myLine.LayerId = layer
                myLine.ColorIndex = 7
                collection.Add(myLine)
                myLine = New Line(New Point3d(pt.X, pt.Y - ListHeader_RowPos(rows), 0), New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y - ListHeader_RowPos(rows), 0))
                myLine.LayerId = layer
                myLine.ColorIndex = 7
                collection.Add(myLine)
            End If
            For col As Integer = 0 To cols - 1
                If ArrTexts(row, col) Is Nothing Then Continue For
                Dim ObjT As DBText = ArrTexts(row, col)

                Dim Chieudai As Double = ObjT.Bounds.Value.Width
                Dim Chieucao As Double = ObjT.Bounds.Value.Height

                Dim point2 As Point3d = pt
                Dim pointdau As Point3d = pt
                ObjT.VerticalMode = TextVerticalMode.TextVerticalMid
                Dim temp As Double = 0
                ' A cell is centered when it is in the header row, or in column 0 when numbering
                ' is on or that column's first-row text is STT or ORDER in any letter case.
                If (row = 0 AndAlso header <> "") OrElse (col = 0 AndAlso (stt OrElse (ArrTexts(0, col) IsNot Nothing AndAlso (ArrTexts(0, col).TextString.ToUpper = "STT" OrElse ArrTexts(0, col).TextString.ToUpper = "ORDER")))) Then
                    ObjT.HorizontalMode = TextHorizontalMode.TextCenter
                    pointdau = New Point3d(pt.X + ListHeader_ColPos(col) + 0.5 * ColCollen(col), pt.Y - ListHeader_RowPos(row) - 0.5 * RowCollen(row), 0)
                    point2 = New Point3d(pointdau.X - 0.5 * Chieudai, pointdau.Y - 0.5 * Chieucao, 0)
                ElseIf Double.TryParse(ObjT.TextString, temp) Then
                    ObjT.HorizontalMode = TextHorizontalMode.TextRight
                    pointdau = New Point3d(pt.X + ListHeader_ColPos(col) + 0.9 * ColCollen(col), pt.Y - ListHeader_RowPos(row) - 0.5 * RowCollen(row), 0)
                    point2 = New Point3d(pointdau.X - Chieudai, pointdau.Y - 0.5 * Chieucao, 0)
                Else
                    ObjT.HorizontalMode = TextHorizontalMode.TextLeft
                    pointdau = New Point3d(pt.X + ListHeader_ColPos(col) + 0.1 * ColCollen(col), pt.Y - ListHeader_RowPos(row) - 0.5 * RowCollen(row), 0)
                    point2 = New Point3d(pointdau.X, pointdau.Y - 0.5 * Chieucao, 0)
                End If
                ObjT.Position = point2
                ObjT.AlignmentPoint = pointdau
                ' Column left borders come from row 0 only and run the full height, so a column
                ' whose row-0 cell is empty gets no left line.
                If row = 0 Then
                    myLine = New Line(New Point3d(pt.X + ListHeader_ColPos(col), pt.Y, 0), New Point3d(pt.X + ListHeader_ColPos(col), pt.Y - ListHeader_RowPos(rows), 0))
                    myLine.LayerId = layer
                    myLine.ColorIndex = 7
                    collection.Add(myLine)
                End If
                ' Each row's lines are added before its texts in the returned collection.
                collection.Add(ArrTexts(row, col))
            Next
        Next
        Return collection
    End Function
    ''' <summary>
    ''' Lays out the same grid as the overload above, with a caller-given text size, the current
    ''' layer and text style, no title and no row merge, plus optional sorting. retcontents receives
    ''' the table as it reads after sorting.
    ''' </summary>
    Public Function CreateTable(pt As Point3d, contents As String, ByRef retcontents As String, header As String, Optional sort As Integer = 1, Optional textsize As Double = 1, Optional stt As Boolean = True) As DBObjectCollection
        Dim ret As String = ""
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim collection As New DBObjectCollection
        Dim arrLines = $"{If(header <> "", header & vbLf, "")}{contents}".Split({vbLf}, StringSplitOptions.None)
        Dim arrLine = If(header <> "", header.Split({vbTab}, StringSplitOptions.None), arrLines(0).Split({vbTab}, StringSplitOptions.None))
        Dim rows As Integer = arrLines.Length
        Dim cols As Integer = arrLine.Length + If(stt, 1, 0)
        Dim ArrTexts(rows - 1, cols - 1) As DBText
        Dim ColCollen As New DoubleCollection()
        Dim ListHeader_ColPos As New DoubleCollection()
        ' Rows are 2 text heights here and columns start at 2.5. With the default textsize of 1,
        ' base cells are 2 by 2.5 drawing units.
        Dim RowHight As Double = 2 * textsize, ColWidth As Double = 2.5 * textsize
        For i As Integer = 0 To cols - 1
            ColCollen.Add(ColWidth)
        Next
        Dim RowCollen As New DoubleCollection()
        Dim ListHeader_RowPos As New DoubleCollection()
        For i As Integer = 0 To rows - 1
            RowCollen.Add(RowHight)
        Next
        For i As Integer = 0 To rows - 1
            ListHeader_RowPos.Add(RowHight)
        Next
        For i As Integer = 1 To rows - 1
            ListHeader_RowPos(i) += ListHeader_RowPos(i - 1)
        Next
        ListHeader_RowPos.Insert(0, 0)
        For row As Integer = 0 To rows - 1
            If stt Then arrLines(row) = If(row = 0, "STT" & vbTab, row.ToString("00") & vbTab) & arrLines(row)
            Dim arr = arrLines(row).Split({vbTab}, StringSplitOptions.None)
            For col As Integer = 0 To cols - 1
                If col >= arr.Length Then Continue For
                If arr(col) = "" Then Continue For
                Dim ObjT As New DBText
                ObjT.TextStyleId = Tbls.CurrentTextStyleId()
                ObjT.LayerId = Tbls.CurrentLayerId()
                Dim fld As New Field(arr(col))
                fld.Evaluate()
                ObjT.SetField(fld)
                ObjT.Height = textsize
                Dim ChieuDaiKyTu As Double = ObjT.Bounds.Value.Width
                Dim ChieuCaoKyTu As Double = ObjT.Bounds.Value.Height
                ObjT.Position = pt
                If ColCollen(col) < ChieuDaiKyTu * 1.3 Then
                    ColCollen(col) = Math.Ceiling(1.3 * ChieuDaiKyTu / ColWidth) * ColWidth 'tang the rong cot
                End If
                ArrTexts(row, col) = ObjT
            Next
        Next
        For col As Integer = 0 To cols - 1
            ListHeader_ColPos.Add(ColCollen(col))
        Next

        For col As Integer = 1 To cols - 1
            ListHeader_ColPos(col) += ListHeader_ColPos(col - 1)
        Next
        ListHeader_ColPos.Insert(0, 0)
        ' sort is a column index counted with the number column; 0 or out of range skips sorting.
        ' Row 0 stays as header and, with stt on, column 0 is never swapped, so the numbers stay in
        ' order after sorting.
        If sort > 0 AndAlso sort < cols Then
            ' Each row is compared with every later row and swapped when it is not smaller, giving
            ' ascending String.Compare order on the sort column. Rows with no text in that column
            ' keep their places, and equal values also swap. B, A, C in rows 1 to 3 becomes A, B,
            ' C after one swap.
            For row As Integer = 1 To rows - 1 - 1
                If ArrTexts(row, sort) Is Nothing Then Continue For
                For row2 As Integer = row + 1 To rows - 1
                    If ArrTexts(row2, sort) Is Nothing Then Continue For
                    If String.Compare(ArrTexts(row, sort).TextString, ArrTexts(row2, sort).TextString) >= 0 Then
                        ' Only cell references move. Column widths were computed before sorting
                        ' and stay valid, because every text stays in its column.
                        For col As Integer = If(stt, 1, 0) To cols - 1
                            Dim o As DBText = ArrTexts(row, col)
                            ArrTexts(row, col) = ArrTexts(row2, col)
                            ArrTexts(row2, col) = o
                        Next
                    End If
                Next
            Next
        End If


        For row As Integer = 0 To rows - 1
            Dim rowText As String = ""
            Dim myLine As New Line(New Point3d(pt.X, pt.Y - ListHeader_RowPos(row), 0), New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y - ListHeader_RowPos(row), 0))
            collection.Add(myLine)
            If row = 0 Then
                myLine = New Line(New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y, 0), New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y - ListHeader_RowPos(rows), 0))
                collection.Add(myLine)
                myLine = New Line(New Point3d(pt.X, pt.Y - ListHeader_RowPos(rows), 0), New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y - ListHeader_RowPos(rows), 0))
                collection.Add(myLine)
            End If
            For col As Integer = 0 To cols - 1
                If ArrTexts(row, col) Is Nothing Then Continue For
                Dim ObjT As DBText = ArrTexts(row, col)

                Dim Chieudai As Double = ObjT.Bounds.Value.Width
                Dim Chieucao As Double = ObjT.Bounds.Value.Height

                Dim point2 As Point3d = pt
                Dim pointdau As Point3d = pt
                ObjT.VerticalMode = TextVerticalMode.TextVerticalMid
                Dim temp As Double = 0
                If (row = 0 AndAlso header <> "") OrElse (col = 0 AndAlso (stt OrElse (ArrTexts(0, col) IsNot Nothing AndAlso (ArrTexts(0, col).TextString.ToUpper = "STT" OrElse ArrTexts(0, col).TextString.ToUpper = "ORDER")))) Then
                    ObjT.HorizontalMode = TextHorizontalMode.TextCenter
                    pointdau = New Point3d(pt.X + ListHeader_ColPos(col) + 0.5 * ColCollen(col), pt.Y - ListHeader_RowPos(row) - 0.5 * RowCollen(row), 0)
                    point2 = New Point3d(pointdau.X - 0.5 * Chieudai, pointdau.Y - 0.5 * Chieucao, 0)
                ElseIf Double.TryParse(ObjT.TextString, temp) Then
                    ObjT.HorizontalMode = TextHorizontalMode.TextRight
                    pointdau = New Point3d(pt.X + ListHeader_ColPos(col) + 0.9 * ColCollen(col), pt.Y - ListHeader_RowPos(row) - 0.5 * RowCollen(row), 0)
                    point2 = New Point3d(pointdau.X - Chieudai, pointdau.Y - 0.5 * Chieucao, 0)
                Else
                    ObjT.HorizontalMode = TextHorizontalMode.TextLeft
                    pointdau = New Point3d(pt.X + ListHeader_ColPos(col) + 0.1 * ColCollen(col), pt.Y - ListHeader_RowPos(row) - 0.5 * RowCollen(row), 0)
                    point2 = New Point3d(pointdau.X, pointdau.Y - 0.5 * Chieucao, 0)
                End If
                ObjT.Position = point2
                ObjT.AlignmentPoint = pointdau
                If row = 0 Then
                    myLine = New Line(New Point3d(pt.X + ListHeader_ColPos(col), pt.Y, 0), New Point3d(pt.X + ListHeader_ColPos(col), pt.Y - ListHeader_RowPos(rows), 0))
                    collection.Add(myLine)
                End If
                collection.Add(ArrTexts(row, col))
                ' retcontents joins each row's texts with tabs and the rows with line feeds,
                ' including the header and STT column. Empty cells add nothing, so later fields of
                ' that row shift one place left in the string.
                rowText &= If(rowText = "", "", vbTab) & ObjT.TextString
            Next
            ret &= If(ret = "", "", vbLf) & rowText
        Next
        retcontents = ret
        Return collection
    End Function
    ''' <summary>
    ''' Works inside the caller's transaction, and the caller commits it. Each text is appended to
    ''' the current space as soon as it is made, and the grid lines are appended at the end. The
    ''' returned collection therefore holds only lines, while the texts are already in the database.
    ''' The numbering column is always added.
    ''' </summary>
    Public Function CreateFieldsTable(tr As Transaction, pt As Point3d, contents As String, header As String, Optional textsize As Double = 1) As DBObjectCollection
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim btr As BlockTableRecord = TryCast(tr.GetObject(HostApplicationServices.WorkingDatabase.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
        Dim collection As New DBObjectCollection
        Dim arrLines = $"{If(header <> "", header & vbLf, "")}{contents}".Split({vbLf}, StringSplitOptions.None)
        Dim arrLine = If(header <> "", header.Split({vbTab}, StringSplitOptions.None), arrLines(0).Split({vbTab}, StringSplitOptions.None))
        Dim rows As Integer = arrLines.Length
        Dim cols As Integer = arrLine.Length + 1
        Dim ArrTexts(rows - 1, cols - 1) As DBText
        Dim ColCollen As New DoubleCollection()
        Dim ListHeader_ColPos As New DoubleCollection()
        Dim RowHight As Double = 2 * textsize, ColWidth As Double = 2.5 * textsize
        For i As Integer = 0 To cols - 1
            ColCollen.Add(ColWidth)
        Next
        Dim RowCollen As New DoubleCollection()
        Dim ListHeader_RowPos As New DoubleCollection()
        For i As Integer = 0 To rows - 1
            RowCollen.Add(RowHight)
        Next
        For i As Integer = 0 To rows - 1
            ListHeader_RowPos.Add(RowHight)
        Next
        For i As Integer = 1 To rows - 1
            ListHeader_RowPos(i) += ListHeader_RowPos(i - 1)
        Next
        ListHeader_RowPos.Insert(0, 0)

        For row As Integer = 0 To rows - 1
            arrLines(row) = If(row = 0, "STT", row.ToString("00")) & vbTab & arrLines(row)
            Dim arr = arrLines(row).Split({vbTab}, StringSplitOptions.None)
            For col As Integer = 0 To cols - 1
                If col >= arr.Length Then Continue For
                If arr(col) = "" Then Continue For
                Dim ObjT As New DBText
                ' The text is put in the database before its field is set, and the field is then
                ' registered with the same transaction.
                btr.AppendEntity(ObjT)
                tr.AddNewlyCreatedDBObject(ObjT, True)
                Dim fld As New Field(arr(col))
                fld.Evaluate()
                ObjT.SetField(fld)
                tr.AddNewlyCreatedDBObject(fld, True)
                ObjT.Height = textsize ' vẽ chiều cao chữ
                Dim ChieuDaiKyTu As Double = ObjT.Bounds.Value.Width
                ObjT.Position = pt

                If ColCollen(col) < ChieuDaiKyTu * 1.3 Then
                    ColCollen(col) = Math.Ceiling(1.3 * ChieuDaiKyTu / ColWidth) * ColWidth 'tang the rong cot
                End If
                ArrTexts(row, col) = ObjT
            Next
        Next
        For col As Integer = 0 To cols - 1
            ListHeader_ColPos.Add(ColCollen(col))
        Next

        For col As Integer = 1 To cols - 1
            ListHeader_ColPos(col) += ListHeader_ColPos(col - 1)
        Next
        ListHeader_ColPos.Insert(0, 0)
        For row As Integer = 0 To rows - 1
            Dim myLine As New Line(New Point3d(pt.X, pt.Y - ListHeader_RowPos(row), 0), New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y - ListHeader_RowPos(row), 0))
            collection.Add(myLine)
            If row = 0 Then
                myLine = New Line(New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y, 0), New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y - ListHeader_RowPos(rows), 0))
                collection.Add(myLine)
                myLine = New Line(New Point3d(pt.X, pt.Y - ListHeader_RowPos(rows), 0), New Point3d(pt.X + ListHeader_ColPos(cols), pt.Y - ListHeader_RowPos(rows), 0))
                collection.Add(myLine)
            End If
            For col As Integer = 0 To cols - 1
                If ArrTexts(row, col) Is Nothing Then Continue For
                Dim ObjT As DBText = ArrTexts(row, col)

                Dim Chieudai As Double = ObjT.Bounds.Value.Width
                Dim Chieucao As Double = ObjT.Bounds.Value.Height

                Dim point2 As Point3d = pt
                Dim pointdau As Point3d = pt
                ObjT.VerticalMode = TextVerticalMode.TextVerticalMid
                Dim temp As Double = 0
                ' Here the first row and first column are always centered, whatever the header
                ' argument.
                If row = 0 OrElse col = 0 Then
                    ObjT.HorizontalMode = TextHorizontalMode.TextCenter
                    pointdau = New Point3d(pt.X + ListHeader_ColPos(col) + 0.5 * ColCollen(col), pt.Y - ListHeader_RowPos(row) - 0.5 * RowCollen(row), 0)
                    point2 = New Point3d(pointdau.X - 0.5 * Chieudai, pointdau.Y - 0.5 * Chieucao, 0)
                ElseIf Double.TryParse(ObjT.TextString, temp) Then
                    ObjT.HorizontalMode = TextHorizontalMode.TextRight
                    pointdau = New Point3d(pt.X + ListHeader_ColPos(col) + 0.9 * ColCollen(col), pt.Y - ListHeader_RowPos(row) - 0.5 * RowCollen(row), 0)
                    point2 = New Point3d(pointdau.X - Chieudai, pointdau.Y - 0.5 * Chieucao, 0)
                Else
                    ObjT.HorizontalMode = TextHorizontalMode.TextLeft
                    pointdau = New Point3d(pt.X + ListHeader_ColPos(col) + 0.1 * ColCollen(col), pt.Y - ListHeader_RowPos(row) - 0.5 * RowCollen(row), 0)
                    point2 = New Point3d(pointdau.X, pointdau.Y - 0.5 * Chieucao, 0)
                End If
                ObjT.Position = point2
                ObjT.AlignmentPoint = pointdau
                If row = 0 Then
                    myLine = New Line(New Point3d(pt.X + ListHeader_ColPos(col), pt.Y, 0), New Point3d(pt.X + ListHeader_ColPos(col), pt.Y - ListHeader_RowPos(rows), 0))
                    collection.Add(myLine)
                End If
            Next
        Next
        ' Only lines were added to the collection, so this appends the borders to the current
        ' space opened at the start.
        For Each obj As DBObject In collection
            btr.AppendEntity(TryCast(obj, Entity))
            tr.AddNewlyCreatedDBObject(obj, True)
        Next
        Return collection
    End Function


End Module
End Namespace

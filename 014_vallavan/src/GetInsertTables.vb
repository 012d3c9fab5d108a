' Draws a plain table, made of lines and single-line texts, from tab-separated rows and lets the
' user place it by dragging. InsertTableGetPoint builds the table at the origin for the preview
' and hands the objects to InsertTalbeJig, which draws them shifted to the cursor. After the drag
' it disposes them and, if a point was picked, rebuilds the table there and appends it to the
' current space in one transaction. CreateTable does all layout: fixed row height, columns widened
' to fit their text, and cell alignment chosen by row, column and whether the text is numeric.
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface

Module GetInsertTables
    ''' <summary>
    ''' Returns the drag status; on a keyword answer the keyword goes into kw and nothing is added.
    ''' The preview objects are never added to the database, so they are disposed right after the
    ''' drag whatever the result.
    ''' </summary>
    Public Function InsertTableGetPoint(ByVal contents As String, ByVal header As String, ByVal title As String, ByRef kw As String, ByVal KeyPath As String, Optional ByVal stt As Boolean = True) As PromptStatus
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        ' Built at the origin so that the jig's displacement by the drag point puts the preview
        ' under the cursor.
        Dim dbs As DBObjectCollection = CreateTable(New Point3d(0, 0, 0), contents, header, title, KeyPath, stt)
        Dim pio As JigPromptPointOptions = New JigPromptPointOptions(vbCr & "Xác định điểm đặt")
        Dim jig As InsertTalbeJig = New InsertTalbeJig(pio, dbs)
        Dim res As PromptResult = ed.Drag(jig)
        Dim rets As PromptStatus = res.Status
        For Each obj As DBObject In dbs
            obj.Dispose()
        Next

        If rets = PromptStatus.OK Then
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTableRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim list As List(Of Field) = New List(Of Field)()
                ' The table is rebuilt at the picked point because the preview objects were
                ' already disposed.
                dbs = CreateTable(jig.DragPoint, contents, header, title, KeyPath, stt)

                For Each obj As DBObject In dbs
                    Dim ent As Entity = TryCast(obj, Entity)
                    btr.AppendEntity(ent)
                    trans.AddNewlyCreatedDBObject(ent, True)
                Next

                trans.Commit()
            End Using
        ElseIf rets = PromptStatus.Keyword Then
            kw = res.StringResult
        End If

        Return rets
    End Function

    Function CreateTable(ByVal pt As Point3d, ByVal contents As String, ByVal header As String, ByVal title As String, ByVal keypath As String, Optional ByVal stt As Boolean = True, Optional ByVal dtb As Database = Nothing) As DBObjectCollection
        Dim adoc As Autodesk.AutoCAD.ApplicationServices.Document = Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = adoc.Editor
        If dtb Is Nothing Then dtb = HostApplicationServices.WorkingDatabase
        ' rate is the text height; rows are 2 × rate = 500 high and columns start at 2.5 × rate =
        ' 625 wide.
        Dim rate As Double = 250
        Dim ents As New DBObjectCollection
        ' A given header becomes row 0; the column count comes from the header or else from the
        ' first content line, so later lines with more tab fields lose the extras.
        Dim conts As String() = ((If(header <> "", header & vbLf, "")) & contents).Split(vbLf)
        Dim hath As String() = If(header <> "", header.Split(vbTab), conts(0).Split(vbTab))

        Dim row As Integer = conts.Length 'số hàng =cột số dòng dữ liệu (không tính ô tiêu đề)
        ' With numbering on, one extra column leaves room for the numbering column added below.
        Dim col As Integer = hath.Length + If(stt, 1, 0) 'số cột
        Dim tbob(row - 1, col - 1) As DBText 'mảng đối tượng text lưu trữ thông tin nội dung
        Dim llim As New DoubleCollection 'mảng độ rộng các cột
        Dim wlim As New DoubleCollection 'mảng tương ứng chiều cao các dòng và chiều rộng các cột

        Dim hwid = 2 * rate
        Dim hcol As Double = 2.5 * rate
        For i As Integer = 0 To col - 1
            llim.Add(hcol)
        Next
        Dim hlim As New DoubleCollection
        Dim wwid As New DoubleCollection
        For i As Integer = 0 To row - 1
            hlim.Add(hwid)
        Next
        For i As Integer = 0 To row - 1
            wwid.Add(hwid)
        Next
        ' wwid becomes the cumulative top offset of each row: with 3 rows it ends as 0, 500, 1000,
        ' 1500, the last entry being the total table height.
        For i As Integer = 1 To row - 1
            wwid(i) += wwid(i - 1)
        Next
        wwid.Insert(0, 0)
        For i As Integer = 0 To row - 1
            ' With numbering, row 0 gets STT and later rows get 01, 02 and so on, even when row 0
            ' is a content line because no header was given.
            If stt Then conts(i) = If(i = 0, "STT" & vbTab, i.ToString("00") & vbTab) & conts(i)
            Dim ts As String() = conts(i).Split(vbTab)
            For j As Integer = 0 To col - 1
                ' Empty or missing cells leave Nothing in tbob, which later skips both the text
                ' and, in row 0, that column's left border.
                If j >= ts.Length OrElse ts(j) = "" Then Continue For
                Dim tb As New DBText
                SetTextStyle(tb, "S.BTEXT")
                SetLayer(tb, "LA.TEXT")
                tb.ColorIndex = 256
                ' Cell text goes through a Field and is evaluated, so field codes in the input
                ' show their values.
                Dim tbf As Field = New Field(ts(j))
                tbf.Evaluate()
                tb.SetField(tbf)
                tb.Height = rate
                Dim ltb As Double = Width(tb.Bounds)
                tb.Position = pt
                ' A column widens to the next multiple of 625 that holds 1.3 times the text width:
                ' text 1000 wide needs 1300, so the column becomes 3 × 625 = 1875.
                If llim(j) < ltb * 1.3 Then llim(j) = Math.Ceiling(1.3 * ltb / hcol) * hcol 'tìm độ rộng cột lớn nhất
                tbob(i, j) = tb
            Next
        Next
        For j As Integer = 0 To col - 1
            wlim.Add(llim(j))
        Next
        ' wlim holds the cumulative left edges of the columns after the leading 0, so wlim(col) is
        ' the full table width.
        For i As Integer = 1 To col - 1
            wlim(i) += wlim(i - 1)
        Next
        wlim.Insert(0, 0)
        'Vẽ bảng
        For i As Integer = 0 To row - 1
            ' Each row draws only its top line; the bottom and right borders are added once while
            ' handling row 0.
            Dim li As New Line(New Point3d(pt.X, pt.Y - wwid(i), 0), New Point3d(pt.X + wlim(col), pt.Y - wwid(i), 0))
            SetLayer(li, "LA.BT")
            li.ColorIndex = 256
            ents.Add(li)
            If i = 0 Then
                If title <> "" Then
                    Dim tbt As New DBText
                    tbt.Height = rate
                    tbt.TextString = title
                    SetTextStyle(tbt, "S.BTEXT")
                    SetLayer(tbt, "LA.TEXT")
                    tbt.ColorIndex = 256
                    Dim wtit As Double = Width(tbt.Bounds)
                    Dim htit As Double = tbt.Height
                    ' The title is centred over the table, with its middle one text height above
                    ' the top line.
                    Dim p1 As New Point3d(pt.X + 0.5 * wlim(col), pt.Y + htit, 0)
                    Dim p0 As New Point3d(p1.X - 0.5 * wtit, p1.Y - 0.5 * htit, 0)
                    tbt.Position = p1
                    tbt.VerticalMode = TextVerticalMode.TextVerticalMid
                    tbt.HorizontalMode = TextHorizontalMode.TextCenter
                    tbt.Position = p0
                    tbt.AlignmentPoint = p1
                    ents.Add(tbt)
                End If
                li = New Line(New Point3d(pt.X + wlim(col), pt.Y, 0), New Point3d(pt.X + wlim(col), pt.Y - wwid(row), 0))
                SetLayer(li, "LA.BT")
                li.ColorIndex = 256
                ents.Add(li)
                li = New Line(New Point3d(pt.X, pt.Y - wwid(row), 0), New Point3d(pt.X + wlim(col), pt.Y - wwid(row), 0))
                SetLayer(li, "LA.BT")
                li.ColorIndex = 256
                ents.Add(li)
            End If
            'vẽ cột
            For j As Integer = 0 To col - 1
                If tbob(i, j) IsNot Nothing Then
                    Dim tb As DBText = tbob(i, j)
                    Dim w As Double = Width(tb.Bounds)
                    Dim h As Double = tb.Height
                    Dim p1, p0 As Point3d 'chuẩn hóa toạ độ điểm đặt text
                    p0 = pt : p1 = pt
                    tb.VerticalMode = TextVerticalMode.TextVerticalMid
                    Dim Num As Double = 0
                    ' Row 0 is centred when a header was given, and column 0 is centred when
                    ' numbering is on or its row-0 cell reads STT or ORDER in any case; otherwise
                    ' numbers are right-aligned at 90% of the column width and other text
                    ' left-aligned at 10%, all vertically centred in the row.
                    If (i = 0 AndAlso header <> "") OrElse (j = 0 AndAlso (stt OrElse tbob(0, j) IsNot Nothing) AndAlso ((Not (Not stt AndAlso tbob(0, j).TextString.ToUpper <> "STT")) OrElse tbob(0, j).TextString.ToUpper = "ORDER")) Then
                        tb.HorizontalMode = TextHorizontalMode.TextCenter
                        p1 = New Point3d(pt.X + wlim(j) + 0.5 * llim(j), pt.Y - wwid(i) - 0.5 * hlim(i), 0)
                        p0 = New Point3d(p1.X - 0.5 * w, p1.Y - 0.5 * h, 0)
                    ElseIf Double.TryParse(tb.TextString, Num) Then
                        tb.HorizontalMode = TextHorizontalMode.TextRight
                        p1 = New Point3d(pt.X + wlim(j) + 0.9 * llim(j), pt.Y - wwid(i) - 0.5 * hlim(i), 0)
                        p0 = New Point3d(p1.X - w, p1.Y - 0.5 * h, 0)
                    Else
                        tb.HorizontalMode = TextHorizontalMode.TextLeft
                        p1 = New Point3d(pt.X + wlim(j) + 0.1 * llim(j), pt.Y - wwid(i) - 0.5 * hlim(i), 0)
                        p0 = New Point3d(p1.X, p1.Y - 0.5 * h, 0)
                    End If
                    ' Position gets the estimated start point from the measured width and height,
                    ' while AlignmentPoint is the anchor that the chosen alignment modes use.
                    tb.Position = p0
                    tb.AlignmentPoint = p1
                    If i = 0 Then
                        ' Vertical lines come only from cells present in row 0, one at the left
                        ' edge of each such column.
                        li = New Line(New Point3d(pt.X + wlim(j), pt.Y, 0), New Point3d(pt.X + wlim(j), pt.Y - wwid(row), 0))
                        SetLayer(li, "LA.BT")
                        li.ColorIndex = 256
                        ents.Add(li)
                    End If
                    ents.Add(tbob(i, j))
                End If
            Next
        Next
        Return ents
    End Function

End Module

' Khai báo lớp Inserttablejig với d
Public Class InsertTalbeJig
    Inherits DrawJig
    ''' <summary>
    ''' Set by Sampler on each accepted point and read by the caller after the drag to place the
    ''' final table.
    ''' </summary>
    Public DragPoint As Point3d
    Dim moptions As JigPromptPointOptions
    Public JigTable As Table
    Public jigdbs As DBObjectCollection
    Private rand As New Random
    Sub New(ByVal options As JigPromptPointOptions, ByVal dbs As DBObjectCollection)
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        moptions = options
        jigdbs = dbs
    End Sub
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean
        Dim ed As Editor = Application.DocumentManager.MdiActiveDocument.Editor
        'WorldGeometry là lớp cho phép dựng hình theo mô hình ba chiều. Nhưng để làm được điều đó, dùng phương sau thông qua lớp WorldDraw
        Dim geo As WorldGeometry = draw.Geometry
        'Nếu hình học đang xét không rỗng thì
        If Not (geo Is Nothing) Then
            ' Only X and Y of the drag point shift the preview; the objects themselves are never
            ' moved, so the transform is pushed and popped around each redraw.
            geo.PushModelTransform(Matrix3d.Displacement(New Vector3d(DragPoint.X, DragPoint.Y, 0)))
            For Each obj As DBObject In jigdbs
                Dim ent As Entity = TryCast(obj, Entity)
                geo.Draw(ent.Drawable)
            Next
            geo.PopModelTransform()
        End If
        Return True
    End Function

    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        ' Each accepted point replaces DragPoint, which WorldDraw uses for the next preview; any
        ' other status returns Cancel.
        Dim points As PromptPointResult = prompts.AcquirePoint(moptions)
        If points.Status = PromptStatus.OK Then
            DragPoint = points.Value
            Return SamplerStatus.OK
        End If
        'nếu status ko trả về là OK
        Return SamplerStatus.Cancel
    End Function
End Class

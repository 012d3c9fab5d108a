' Builds a plain table from tab- and line-feed-separated text, made of lines, text and fields, and
' lets the user place it by dragging. InsertTableGetPoint calls CreateTable once at the origin to
' get preview objects and hands them to InsertTalbeJig. The jig's Sampler records the cursor in
' DragPoint, and its WorldDraw draws the preview shifted by that point. When the drag ends the
' preview is disposed; on OK, CreateTable is called again at the picked point and its result is
' appended to the current space. CreateTable only builds entities in memory and adds nothing to a
' database itself.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports vallavan.Mat_Bang_Dam

Module GetInsertTables
    ''' <summary>
    ''' Returns the drag status. kw is written only when the drag ends on a keyword, and nothing is
    ''' added to the drawing unless the status is OK.
    ''' </summary>
    Public Function InsertTableGetPoint(ByVal contents As String,
                                        ByVal header As String,
                                        ByVal title As String,
                                        ByRef kw As String,
                                        ByVal KeyPath As String,
                                        Optional ByVal stt As Boolean = True) As PromptStatus
        Dim db As Database = HostApplicationServices.WorkingDatabase
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        ' The preview is built at the origin because the jig draws it displaced by the vector from
        ' the origin to DragPoint, which puts the table's top-left corner on the cursor.
        Dim dbs = CreateTable(New Point3d(0, 0, 0), contents, header, title, KeyPath, stt)

        Dim jigopts As New JigPromptPointOptions(vbCr + "Xác định điểm đặt")
        Dim tbljig As New InsertTalbeJig(jigopts, dbs)
        Dim rezz As PromptResult = ed.Drag(tbljig)
        InsertTableGetPoint = rezz.Status
        ' The preview objects never join a database, so they are disposed whatever the outcome;
        ' the committed table is a fresh set built below.
        For Each dbo As DBObject In dbs
            dbo.Dispose()
        Next
        If rezz.Status = PromptStatus.OK Then
            Using trans As Transaction = db.TransactionManager.StartTransaction
                Dim btr As BlockTableRecord = TryCast(trans.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim flds As New List(Of Field)
                ' Rebuilding at the picked point puts the position into the geometry itself
                ' instead of transforming the disposed preview copies.
                dbs = CreateTable(tbljig.DragPoint, contents, header, title, KeyPath, stt)
                For Each dbo As DBObject In dbs
                    Dim ent As Entity = TryCast(dbo, Entity)
                    btr.AppendEntity(ent)
                    trans.AddNewlyCreatedDBObject(ent, True)
                Next
                trans.Commit()
            End Using
        ElseIf rezz.Status = PromptStatus.Keyword Then
            kw = rezz.StringResult
        End If
        Return rezz.Status
    End Function
    ''' <summary>
    ''' Lays out one row per line-feed-separated line and one column per tab-separated header field,
    ''' plus a leading numbering column when stt is set. pt is the top-left corner of the grid, rows
    ''' grow downward, and a non-empty title sits above it. The returned collection holds the grid
    ''' lines, the title and the cell texts.
    ''' </summary>
    Function CreateTable(ByVal pt As Point3d,
                         ByVal contents As String,
                         ByVal header As String,
                         ByVal title As String,
                         ByVal keypath As String,
                         Optional ByVal stt As Boolean = True,
                         Optional ByVal dtb As Database = Nothing) As DBObjectCollection
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        If dtb Is Nothing Then
            dtb = HostApplicationServices.WorkingDatabase
        End If

        Dim txtH As Double = 250
        Dim tols = New DBObjectCollection
        Dim lines = (If(header <> "", header + vbLf, "") + contents).Split(vbLf)
        Dim hds As String() = If(header <> "", header.Split(vbTab),
                                 lines(0).Split(vbTab))

        Dim tblRows As Integer = lines.Length
        ' With stt, one extra column holds the STT numbering.
        Dim tblCols As Integer = hds.Length + If(stt, 1, 0)
        ' Cells left Nothing stand for empty or missing values, and the drawing loop skips them.
        Dim tbls = (New DBText(tblRows - 1, tblCols - 1) {})
        Dim dbx As New DoubleCollection
        Dim dby As New DoubleCollection
        ' Row height is fixed at twice the text height (500), and every column starts 2.5 times as
        ' wide (625).
        Dim rh = 2 * txtH
        Dim cw = 2.5 * txtH
        For i = 0 To tblCols - 1
            dbx.Add(cw)
        Next

        Dim roh = New DoubleCollection
        Dim doh = New DoubleCollection
        For i = 0 To tblRows - 1
            roh.Add(rh)
        Next
        For i = 0 To tblRows - 1
            doh.Add(rh)
        Next

        ' Prefix sums plus the leading 0 turn doh into row-top offsets: for three rows it becomes
        ' 0, 500, 1000, 1500, and doh(tblRows) is the full height.
        For i = 1 To tblRows - 1
            doh(i) += doh(i - 1)
        Next
        doh.Insert(0, 0)

        For i = 0 To tblRows - 1
            If stt Then
                ' Row 0 gets the STT heading and every later row its index padded to two digits,
                ' so row 3 gets 03; this also happens when row 0 is a content line because no
                ' header was given.
                lines(i) = If(i = 0, "STT" + vbTab,
                              i.ToString("00") + vbTab) + lines(i)
            End If

            Dim vals = lines(i).Split(vbTab)
            ' Values beyond tblCols are dropped, and missing or empty values leave the cell
            ' Nothing.
            For j = 0 To tblCols - 1
                If j >= vals.Length OrElse vals(j) = "" Then
                    Continue For
                End If

                Dim tx = New DBText
                SetTextStyle(tx, "STEXT")
                SetLayer(tx, LA_TEXT)
                tx.ColorIndex = 256
                ' Each value becomes a field that is evaluated before the text is measured, so the
                ' width reflects the displayed result.
                Dim fd As New Field(vals(j))
                fd.Evaluate()
                tx.SetField(fd)
                tx.Height = txtH

                Dim w = tx.Bounds.Value.Width
                tx.Position = pt
                ' A column widens to the next multiple of 625 that leaves 30 percent slack: text
                ' 1000 wide needs 1300, ceil(1300/625)=3, so the column becomes 1875. Widths only
                ' grow, so the widest cell decides.
                If dbx(j) < w * 1.3 Then
                    dbx(j) = Math.Ceiling(1.3 * w / cw) * cw
                End If
                tbls(i, j) = tx
            Next
        Next

        ' dby repeats the doh scheme for columns: dby(j) is the left edge of column j and
        ' dby(tblCols) the total width.
        For i = 0 To tblCols - 1
            dby.Add(dbx(i))
        Next

        For i = 1 To tblCols - 1
            dby(i) += dby(i - 1)
        Next
        dby.Insert(0, 0)

        For i = 0 To tblRows - 1
            ' One horizontal line is drawn at each row top; the bottom edge is added separately
            ' while row 0 is handled.
            Dim ln = New Line(New Point3d(pt.X, pt.Y - doh(i), 0),
                              New Point3d(pt.X + dby(tblCols), pt.Y - doh(i), 0))
            SetLayer(ln, LA_BT)
            ln.ColorIndex = 256
            tols.Add(ln)

            If i = 0 Then
                If title <> "" Then
                    Dim tts As New DBText
                    tts.Height = txtH
                    tts.TextString = title
                    SetTextStyle(tts, "STEXT")
                    SetLayer(tts, LA_TEXT)
                    tts.ColorIndex = 256
                    Dim wd = tts.Bounds.Value.Width
                    Dim hg = tts.Height
                    ' The title is centred on the table width, with its middle one text height
                    ' above the top line.
                    Dim p = New Point3d(pt.X + 0.5 * dby(tblCols), pt.Y + hg, 0)
                    Dim pp = New Point3d(p.X - 0.5 * wd, p.Y - 0.5 * hg, 0)
                    tts.Position = p
                    tts.VerticalMode = TextVerticalMode.TextVerticalMid
                    tts.HorizontalMode = TextHorizontalMode.TextCenter
                    tts.Position = pp
                    tts.AlignmentPoint = p
                    tols.Add(tts)
                End If

                ' Row 0 also adds the right border and the bottom border, so each is drawn once.
                ln = New Line(New Point3d(pt.X + dby(tblCols), pt.Y, 0),
                              New Point3d(pt.X + dby(tblCols), pt.Y - doh(tblRows), 0))
                SetLayer(ln, LA_BT)
                ln.ColorIndex = 256
                tols.Add(ln)

                ln = New Line(New Point3d(pt.X, pt.Y - doh(tblRows), 0),
                              New Point3d(pt.X + dby(tblCols), pt.Y - doh(tblRows), 0))
                SetLayer(ln, LA_BT)
                ln.ColorIndex = 256
                tols.Add(ln)
            End If

            For j = 0 To tblCols - 1
                If tbls(i, j) Is Nothing Then
                    Continue For
                End If
                Dim tx = tbls(i, j)
                Dim w = tx.Bounds.Value.Width
                Dim h = tx.Height
                Dim p1, p2 As Point3d
                p1 = pt : p2 = pt
                tx.VerticalMode = TextVerticalMode.TextVerticalMid
                Dim value As Double = 0

                ' Header cells are centred when a header was given, and so is column 0 when
                ' numbering is on or row 0's column-0 text reads STT or ORDER in any case. AndAlso
                ' binds tighter than OrElse, so the Nothing check guards only the heading
                ' comparisons.
                If (i = 0 AndAlso header <> "") OrElse
                    (j = 0 AndAlso (stt OrElse tbls(0, j) IsNot Nothing AndAlso (tbls(0, j).TextString.ToUpper() = "STT" OrElse
                                    tbls(0, j).TextString.ToUpper() = "ORDER"))) Then
                    tx.HorizontalMode = TextHorizontalMode.TextCenter
                    ' p2 is the alignment point in the middle of the cell; p1 derives a matching
                    ' Position from the measured width and height.
                    p2 = New Point3d(pt.X + dby(j) + 0.5 * dbx(j), pt.Y - doh(i) - 0.5 * roh(i), 0)
                    p1 = New Point3d(p2.X - 0.5 * w, p2.Y - 0.5 * h, 0)
                ElseIf Double.TryParse(tx.TextString, value) Then
                    tx.HorizontalMode = TextHorizontalMode.TextRight
                    p2 = New Point3d(pt.X + dby(j) + 0.9 * dbx(j), pt.Y - doh(i) - 0.5 * roh(i), 0)
                    p1 = New Point3d(p2.X - w, p2.Y - 0.5 * h, 0)
                Else
                    tx.HorizontalMode = TextHorizontalMode.TextLeft
                    p2 = New Point3d(pt.X + dby(j) + 0.1 * dbx(j), pt.Y - doh(i) - 0.5 * roh(i), 0)
                    p1 = New Point3d(p2.X, p2.Y - 0.5 * h, 0)
                End If
                tx.Position = p1
                tx.AlignmentPoint = p2

                ' Column dividers are drawn while row 0 is processed, at each column's left edge
                ' and across the full height, so a column whose row-0 cell is Nothing gets no
                ' divider.
                If i = 0 Then
                    ln = New Line(New Point3d(pt.X + dby(j), pt.Y, 0),
                                 New Point3d(pt.X + dby(j), pt.Y - doh(tblRows), 0))
                    SetLayer(ln, LA_BT)
                    ln.ColorIndex = 256
                    tols.Add(ln)
                End If

                tols.Add(tbls(i, j))
            Next
        Next

        Return tols
    End Function
End Module
''' <summary>
''' Preview jig that draws a fixed set of entities offset by the current cursor point.
''' </summary>
Public Class InsertTalbeJig : Inherits DrawJig
    Public DragPoint As Point3d
    Private moptions As JigPromptPointOptions
    Public JigTable As Table
    Public jigdbs As DBObjectCollection
    Private rand As New Random
    Public Sub New(options As JigPromptPointOptions,
                   dbs As DBObjectCollection)
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor

        moptions = options
        jigdbs = dbs
    End Sub
    Protected Overrides Function WorldDraw(ByVal draw As WorldDraw) As Boolean

        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim geometry = draw.Geometry

        If (geometry IsNot Nothing) Then

            ' The entities were built at the origin, so displacing by DragPoint moves them under
            ' the cursor without modifying them.
            geometry.PushModelTransform(Matrix3d.Displacement(
                                        New Vector3d(DragPoint.X, DragPoint.Y, 0)))
            For Each dbo As DBObject In jigdbs
                Dim ent As Entity = TryCast(dbo, Entity)
                geometry.Draw(ent.Drawable)
            Next

            geometry.PopModelTransform()
        End If

        Return True
    End Function
    Protected Overrides Function Sampler(ByVal prompts As JigPrompts) As SamplerStatus
        Dim promptRes As PromptPointResult = prompts.AcquirePoint(moptions)
        ' Any non-OK acquisition ends the drag as cancelled. Every successful sample returns OK,
        ' so the preview redraws even when the point has not moved.
        If promptRes.Status <> PromptStatus.OK Then
            Return SamplerStatus.Cancel
        Else
            DragPoint = promptRes.Value
            Return SamplerStatus.OK
        End If
    End Function
End Class

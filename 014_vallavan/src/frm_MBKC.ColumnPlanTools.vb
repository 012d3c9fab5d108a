' Tallies tagged column outlines into a grid table, places new columns interactively, and rebuilds
' drawn column outlines as generated columns in AutoCAD. Column size, offsets and name are held in
' ColumnInfor objects. These come either from a selected curve or from the form's text boxes
' through ColumnInforExtensions.ReadColumn, and ColumnInforExtensions.GenerateColumns draws them.
' The tally fills the Data grid, and the copy button turns that grid into tab-separated clipboard
' text for spreadsheet pasting. The handlers that open a transaction commit it at the end, and
' exploded helper geometry is released through DisposeAll.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    Private Sub btn_tk_mb_cot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_tk_mb_cot.Click
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        ' Only polylines that carry extended data under the MIVELIA.VHH.COL application name can
        ' be picked, so untagged outlines never reach ColumnInfor.
        Dim selPrompt As PromptSelectionResult = _
            ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, _
                "*POLYLINE"), New TypedValue(DxfCode.XDataStart), _
                New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.VHH.COL")}))
        If selPrompt.Status <> PromptStatus.OK Then
            Return
        End If
        Dim cdb As Database = HostApplicationServices.WorkingDatabase
        Dim Items As New List(Of List(Of String))
        Using tr As Transaction = cdb.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = TryCast(tr.GetObject(cdb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim cls As New List(Of ColumnInfor)
            For Each selobj As SelectedObject In selPrompt.Value
                Dim col As ColumnInfor
                Dim pl As Curve = TryCast(tr.GetObject(selobj.ObjectId, OpenMode.ForRead), Curve)
                col = New ColumnInfor(pl)
                ' Curves whose ColumnInfor has an empty Name are left out of the tally.
                If col.Name = "" Then
                Else
                    ' Grouping is by Name alone: a repeated name only raises the Count of the
                    ' first entry seen, whose B and H then stand for the whole group, so
                    ' same-named columns of different sizes are merged.
                    Dim cl1 As ColumnInfor = cls.FirstOrDefault(Function(x) x.Name = col.Name)
                    If cl1 IsNot Nothing Then
                        cl1.Count += 1
                    Else
                        cls.Add(col)
                    End If
                End If
            Next
            ed.WriteMessage(vbLf & "cvs=" & cls.Count)
            Dim Row As List(Of String)
            Dim Rows As New List(Of List(Of String))
            For Each cl As ColumnInfor In cls.OrderBy(Function(x) x.Name)
                Row = New List(Of String)
                ' Each row holds a label, B, H and Count, with sizes rounded to whole units; for
                ' example B=300, H=500 and name C1 give "C1 (300x500)", "300", "500".
                Row.Add(cl.Name & " (" & cl.B.ToString("0") & "x" & cl.H.ToString("0") & ")")
                Row.Add(cl.B.ToString("0"))
                Row.Add(cl.H.ToString("0"))
                Row.Add(cl.Count.ToString)
                Rows.Add(Row)
            Next
            ed.WriteMessage(vbLf & "rows=" & Rows.Count)
            Items.AddRange(Rows)
            tr.Commit()
        End Using
        ' The grid is rebuilt from scratch, and each row is prefixed with a running number taken
        ' from the grid's current row count.
        Data.Rows.Clear()
        Rows = New List(Of String)
        For Each Item As List(Of String) In Items
            Rows.Add(String.Join(vbTab, Item.ToArray))
            Dim Row As List(Of String)
            Row = New List(Of String) From {
                (Data.Rows.Count + 1).ToString
            }
            Row.AddRange(Item.ToArray)
            Me.Data.Rows.Add(Row.ToArray)
        Next
        ' The same rows are echoed to the command line as tab-separated text.
        For Each Item As List(Of String) In Items
            ed.WriteMessage(vbLf & String.Join(vbTab, Item.ToArray))
        Next
    End Sub
    Private Sub brn_copy_ra_excel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles brn_copy_ra_excel.Click
        If Me.Data.Rows.Count = 0 Then Return
        Dim fullRows As New List(Of String)
        ' Cells are joined with tabs and rows with line feeds, so a paste into a spreadsheet
        ' splits into the same rows and columns; empty cells become empty strings so the columns
        ' stay aligned.
        For Each row As DataGridViewRow In Me.Data.Rows
            Dim Rows As New List(Of String)
            For Each Cell As DataGridViewCell In row.Cells
                Rows.Add(If(Cell.Value Is Nothing, "", Cell.Value.ToString))
            Next
            fullRows.Add(String.Join(vbTab, Rows))
        Next
        Clipboard.SetText(String.Join(vbLf, fullRows))
        MessageBox.Show("Bảng tiên lượng đã được Copy vào Clipboard. Mở Excel dùng Ctrl+V để Paste dữ liệu!", "Thông báo!")
    End Sub
    Private Sub btn_chen_cot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_chen_cot.Click
        ' The column definition comes from the prefix and size text boxes and is kept in the
        ' form-level field cl; a width or height below 0.00001 cancels the command.
        cl = ColumnInforExtensions.ReadColumn(Me, tbTienTo.Text, txt_Xcot.Text, txt_Ycot.Text, txt_X1cot.Text, txt_Y1cot.Text)
        If cl.B < 0.00001 OrElse cl.H < 0.00001 Then Return
        ' The form is hidden and closed before jigging so the user can pick points in the drawing.
        Me.Hide()
        Close()
        Dim pt As Point3d = Point3d.Origin
        Dim keyword As String = ""
        ' GenerateColumns1 supplies the preview entities the jig drags; an empty collection means
        ' nothing can be drawn.
        Dim ents As DBObjectCollection = ColumnInforExtensions.GenerateColumns1(cl)
        If ents.Count = 0 Then Return
        Dim ids As New ObjectIdCollection
        ' While pt is still the origin, that is, before the first placement, JigTranslation is
        ' used; after that JigTranslationWithoutBasePoint is used. The loop runs until the jig
        ' returns anything other than OK.
        Do While If(pt.DistanceTo(Point3d.Origin) = 0, Jigs.JigTranslation(ents, pt, "", keyword, ""), Jigs.JigTranslationWithoutBasePoint(ents, pt, "", keyword, "")) = PromptStatus.OK
            ' Each accepted point draws the real column at pt, and only non-null ids are kept for
            ' the draw-order step.
            For Each id As ObjectId In ColumnInforExtensions.GenerateColumns(cl, New Point3d() {pt}).Values
                If Not id.IsNull Then ids.Add(id)
            Next
            ' Fresh preview entities are built for the next jig round; if none come back, the
            ' method returns and the draw-order step is skipped.
            ents = ColumnInforExtensions.GenerateColumns1(cl)
            If ents.Count = 0 Then Return
        Loop
        ' Placed columns are sent to the bottom of the draw order so other geometry stays visible
        ' over them.
        If ids.Count > 0 Then DrawOrders.MoveToBottom(ids)
    End Sub
    Private Sub btn_chuyen_MB_sxcad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_chuyen_MB_sxcad.Click
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        Dim selPrompt As PromptSelectionResult
        ' The wildcard *LINE matches lines and polylines, and HATCH admits hatches; any non-curve
        ' picked here is erased below.
        selPrompt = ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "*LINE,HATCH")}))
        If selPrompt.Status <> PromptStatus.OK Then Return
        Me.Hide()
        Dim cdb As Database = doc.Database
        Using tr As Transaction = cdb.TransactionManager.StartTransaction()
            Dim ms As BlockTableRecord = TryCast(tr.GetObject(cdb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim cls As List(Of ColumnInfor) = New List(Of ColumnInfor)
            Dim cvs As New List(Of Curve)
            Dim txts As New List(Of Curve)
            For Each selobj As SelectedObject In selPrompt.Value
                Dim obj As Entity = TryCast(tr.GetObject(selobj.ObjectId, OpenMode.ForWrite), Entity)
                If e Is Nothing Then Continue For
                Dim cv As Curve = TryCast(obj, Curve)
                If cv IsNot Nothing Then
                    ' Curves enclosing more than 10 square units are treated as column outlines,
                    ' and smaller ones as grid lines whose crossings become snap points.
                    If cv.Area > 10 Then txts.Add(cv) Else cvs.Add(cv)
                Else
                    obj.Erase(True)
                End If
            Next
            ' Pairwise intersections of the grid lines, found with tolerance 1, give candidate
            ' column insertion points.
            Dim pts As List(Of Point3d) = Mat_Bang_Cot.TimGiaoCats.ToList(Mat_Bang_Cot.TimGiaoCats.Intersects(cvs, 1))
            EDs.Princ("cvs=" & txts.Count.ToString & " pts=" & pts.Count.ToString, "")
            If pts.Count < 10 Then
                For Each p As Point3d In pts
                    EDs.Princ("p=0" & p.ToString, "")
                Next
            End If
            Dim columns As New List(Of ColumnInfor)
            ' Outlines are handled left to right by bounding-box centre, and top to bottom within
            ' the same X, which decides the order in which names are assigned.
            For Each pl As Curve In txts.OrderBy(Function(x) Coords.Center(x.Bounds.Value).X).ThenBy(Function(x) -Coords.Center(x.Bounds.Value).Y)
                ' A fresh ColumnInfor is read on each pass, so it picks up the prefix text as
                ' advanced by earlier passes.
                Dim cl As ColumnInfor = ColumnInforExtensions.ReadColumn(Me, tbTienTo.Text, txt_Xcot.Text, txt_Ycot.Text, txt_X1cot.Text, txt_Y1cot.Text)
                Dim pto As Point3d = Coords.Center(pl.Bounds.Value)
                ' The insertion point moves to a grid crossing only when one lies within 0.1 of
                ' the outline's centre.
                If pts.Any(Function(x) x.DistanceTo(pto) < 0.1) Then
                    pto = pts.OrderBy(Function(x) x.DistanceTo(pto)).FirstOrDefault
                End If
                Dim dbOfColumns As New DBObjectCollection
                pl.Explode(dbOfColumns)
                Dim lnsOfColumn As New List(Of Autodesk.AutoCAD.DatabaseServices.Line)
                For Each cv As Curve In dbOfColumns
                    Dim line As Autodesk.AutoCAD.DatabaseServices.Line = TryCast(cv, Autodesk.AutoCAD.DatabaseServices.Line)
                    If line IsNot Nothing Then
                        lnsOfColumn.Add(line)
                    End If
                Next
                ' Outlines that explode into fewer than four straight segments, such as arcs or
                ' open shapes, are skipped and their pieces disposed.
                If lnsOfColumn.Count < 4 Then
                    DisposeAll(dbOfColumns)
                    Continue For
                End If
                Dim pts1 As List(Of Point3d) = Mat_Bang_Cot.TimGiaoCats.ToList(Coords.Coordinates(pl))
                Dim pto1 As Point3d = pts1.OrderBy(Function(x) pto.DistanceTo(x)).FirstOrDefault
                ' The two edges meeting at the vertex nearest the insertion point define the
                ' column's sides; any other count, such as a missing or doubled edge, skips the
                ' outline.
                Dim lns0 As List(Of Autodesk.AutoCAD.DatabaseServices.Line) = lnsOfColumn.Where(Function(x) x.StartPoint.DistanceTo(pto1) < 0.1 OrElse x.EndPoint.DistanceTo(pto1) < 0.1).ToList
                If lns0.Count <> 2 Then
                    DisposeAll(dbOfColumns)
                    Continue For
                End If
                Dim ln1 As Autodesk.AutoCAD.DatabaseServices.Line = lns0(0)
                Dim ln2 As Autodesk.AutoCAD.DatabaseServices.Line = lns0(1)
                ' The edge whose leftmost X is smaller becomes ln1, the width edge, and the other
                ' becomes ln2, the height edge.
                If Math.Min(ln2.StartPoint.X, ln2.EndPoint.X) < Math.Min(ln1.StartPoint.X, ln1.EndPoint.X) Then
                    ln1 = lns0(1)
                    ln2 = lns0(0)
                End If
                cl.B = ln1.Length
                cl.H = ln2.Length
                ' The offsets run from ln1's lower-left extent to the insertion point. For
                ' example, if ln1 is the bottom edge from (1000,2000) to (1300,2000) and the
                ' centre is (1150,2250), then Left=150 and Bottom=250.
                cl.Left = pto.X - Math.Min(ln1.StartPoint.X, ln1.EndPoint.X)
                cl.Bottom = pto.Y - Math.Min(ln1.StartPoint.Y, ln1.EndPoint.Y)
                EDs.Princ("CL=" & cl.Name & " B=" & cl.B.ToString & " H=" & cl.H.ToString & " Left=" & cl.Left.ToString & " Bottom=" & cl.Bottom.ToString, "")
                ' Existing columns are matched by offsets agreeing within 0.02, not by size or
                ' name, so one entry can cover outlines of different size.
                Dim cl1 As ColumnInfor = columns.FirstOrDefault(Function(x) Math.Round(Math.Abs(x.Left - cl.Left), 2) < 0.02 AndAlso _
                                                                            Math.Round(Math.Abs(x.Bottom - cl.Bottom), 2) < 0.02)
                If cl1 Is Nothing Then
                    cl1 = cl
                    ' A new column advances the prefix box through Maths.Increase, so the next
                    ' unmatched outline reads a different prefix.
                    Me.tbTienTo.Text = Maths.Increase(Me.tbTienTo.Text, 1)
                    columns.Add(cl1)
                Else
                    cl1.Left = cl.Left
                    cl1.Bottom = cl.Bottom
                End If
                Dim ptds As Dictionary(Of Point3d, ObjectId) = ColumnInforExtensions.GenerateColumns(cl1, New Point3d() {pto})
                EDs.Princ("l0: " & ln1.StartPoint.Y.ToString & " " & ln1.EndPoint.Y.ToString, "")
                ' Realignment runs only if a column was generated and ln1 is not level within 0.1,
                ' that is, the drawn outline is rotated.
                If ptds.Any AndAlso ptds.FirstOrDefault.Value <> ObjectId.Null AndAlso Not Maths.Eq(ln1.StartPoint.Y, ln1.EndPoint.Y, 0.1) Then
                    Dim venga As Polyline = TryCast(tr.GetObject(ptds.FirstOrDefault.Value, OpenMode.ForWrite), Polyline)
                    If venga IsNot Nothing Then
                        Dim dbOfVenga As New DBObjectCollection
                        venga.Explode(dbOfVenga)
                        Dim lns As New List(Of Autodesk.AutoCAD.DatabaseServices.Line)
                        For Each cv As Curve In dbOfVenga
                            Dim ln As Autodesk.AutoCAD.DatabaseServices.Line = TryCast(cv, Autodesk.AutoCAD.DatabaseServices.Line)
                            If ln IsNot Nothing Then
                                lns.Add(ln)
                            End If
                        Next
                        Dim ln_a As Autodesk.AutoCAD.DatabaseServices.Line = lns.FirstOrDefault(Function(x) Math.Min(x.StartPoint.X, x.EndPoint.X) < pto.X)
                        If ln_a IsNot Nothing Then
                            ' Both angles are measured in the default plane, and their difference
                            ' is the turn needed to line the generated edge up with ln1.
                            Dim angle As Double = ln1.StartPoint.GetVectorTo(ln1.EndPoint).AngleOnPlane(New Plane)
                            Dim DeltaAngle As Double = angle - ln_a.StartPoint.GetVectorTo(ln_a.EndPoint).AngleOnPlane(New Plane)

                            ' The rotation turns the generated outline about ln1's start point, so
                            ' a translation is still needed afterwards.
                            venga.TransformBy(Matrix3d.Rotation(DeltaAngle, Vector3d.ZAxis, ln1.StartPoint))

                            ' The generated outline is shifted so its bounding-box centre lands on
                            ' the original outline's centre.
                            venga.TransformBy(Matrix3d.Displacement(Coords.Center(venga.Bounds.Value).GetVectorTo(Coords.Center(pl.Bounds.Value))))
                        End If
                        ' Exploded segments are not in the database, so they are disposed here
                        ' rather than left to the transaction.
                        DisposeAll(dbOfVenga)
                    End If
                End If
                DisposeAll(dbOfColumns)
                ' The source outline is erased once it has been replaced by a generated column.
                pl.Erase(True)
            Next
            tr.Commit()
        End Using
        ' The form closes after the transaction commits, having been hidden since the selection.
        Close()
    End Sub
    ''' <summary>
    ''' Disposes every object produced by Explode, since those objects are not added to the
    ''' database.
    ''' </summary>
    Private Shared Sub DisposeAll(ByVal objs As DBObjectCollection)
        For Each o As DBObject In objs
            o.Dispose()
        Next
    End Sub
End Class

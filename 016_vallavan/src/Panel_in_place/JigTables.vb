' Builds an AutoCAD table from tab- and line-feed-separated text as loose Line and DBText entities
' and lets the user place it by dragging. InsertTableGetPoint asks CreateTable for a preview at
' the origin, drags it with a jig and disposes of it, then on OK rebuilds the table at the picked
' point inside a document lock and transaction and appends the entities to the current space.
' CreateTable sizes everything from the module fields tbChieuCao, detail and MinArea. In detail
' mode it also fits the supplied curves into column 2 and labels their edges with text taken from
' dimensions built by GenerateRD.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.sxBasic
Imports vallavan.Mat_Bang_Dam
Namespace Panel_in_place
Module JigTables
    Public CreateTableXdatas As List(Of ResultBuffer)
    ''' <summary>
    ''' Returns the drag status: OK draws the table, Keyword copies the chosen keyword into kw, and
    ''' any other status adds nothing to the drawing.
    ''' </summary>
    Function InsertTableGetPoint(contents As String, header As String, title As String, ByRef kw As String, KeyPath As String, Optional stt As Boolean = True, Optional merge As Integer = 0, Optional xdatas As List(Of ResultBuffer) = Nothing, Optional cvs As List(Of Curve) = Nothing) As PromptStatus
        Dim sdb As Database = HostApplicationServices.WorkingDatabase
        Dim ed As Editor = Core.Application.DocumentManager.MdiActiveDocument.Editor
        ' The preview omits xdatas and cvs, so the caller's curves are moved and scaled only once,
        ' by the final build, and the caller's xdata list is shifted only once.
        Dim objs As DBObjectCollection = CreateTable(New Point3d(0, 0, 0), contents, header, title, KeyPath, stt,, merge)
        Dim pPtOpts As New JigPromptPointOptions(vbLf & "Xác định điểm đặt")
        pPtOpts.Keywords.Add("Copy")
        pPtOpts.Keywords.Default = "Copy"
        pPtOpts.UserInputControls = UserInputControls.NullResponseAccepted
        Dim pp As New InsertTalbeJig(pPtOpts, objs)

        ' The preview entities are never added to the database, so they are disposed here whatever
        ' the drag result.
        Dim pr As PromptResult = ed.Drag(pp)
        For Each obj As DBObject In objs
            obj.Dispose()
        Next

        Select Case pr.Status
            Case PromptStatus.OK
                Using fc = Curs.Document.LockDocument
                    Using t As Transaction = sdb.TransactionManager.StartTransaction()
                        Dim btr As BlockTableRecord = TryCast(t.GetObject(sdb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        ' The table is rebuilt rather than moving the preview, because the preview
                        ' objects were disposed above.
                        objs = CreateTable(pp.DragPoint, contents, header, title, KeyPath, stt,, merge, xdatas, cvs)
                        For Each obj As DBObject In objs
                            Dim e = TryCast(obj, Entity)
                            btr.AppendEntity(e)
                            t.AddNewlyCreatedDBObject(e, True)
                        Next
                        t.Commit()
                    End Using
                End Using

            Case PromptStatus.Keyword
                kw = pr.StringResult
        End Select

        Return pr.Status
    End Function

    Public detail As Boolean = False
    Public tbChieuCao As Double = 100
    Public MinArea As Double = 100
    ''' <summary>
    ''' Returns new, unowned entities that the caller must append or dispose. Each row is hei tall,
    ''' and each column is at least defHei wide, widened in whole defHei steps to fit its widest
    ''' cell.
    ''' </summary>
    Function CreateTable(pt As Point3d, contents As String, header As String, title As String, keypath As String, Optional stt As Boolean = True, Optional dtb As Database = Nothing, Optional merge As Integer = 0, Optional xdatas As List(Of ResultBuffer) = Nothing, Optional cvs As List(Of Curve) = Nothing) As DBObjectCollection
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor
        If dtb Is Nothing Then dtb = HostApplicationServices.WorkingDatabase
        'Chieu Cao Toi Thieu
        Dim hi As Double = Math.Max(0.1, tbChieuCao)
        Dim la As ObjectId = Tbls.Search(dtb, "LA.KHAC", Tbls.TBType.Layer)
        Dim lat As ObjectId = Tbls.Search(dtb, "LA.TEXT", Tbls.TBType.Layer)
        Dim sta As ObjectId = Tbls.Search(dtb, "S.STEXT", Tbls.TBType.TextStyle)
        Dim rtn As New DBObjectCollection
        Dim contents0 = If(header <> "", header & vbLf, "")
        Dim lns = (contents0 & contents).Split(vbLf)
        ' Inserting an empty entry keeps xdatas(i) aligned with table row i once the header
        ' becomes row 0. This changes the caller's list.
        If Not String.IsNullOrEmpty(header) AndAlso IsNN(xdatas) Then
            xdatas.Insert(0, Nothing)
        End If

        Dim entiArray = If(header <> "", header.Split(vbTab), lns(0).Split(vbTab))
        Dim lnCount = lns.Length
        ' When stt is set, one extra column holds the STT numbering. Cells past this count are dropped.
        Dim entiCount = entiArray.Length + If(stt, 1, 0)
        Dim ents(lnCount - 1, entiCount - 1) As DBText
        Dim ewidth As New DoubleCollection()
        Dim wtr As New DoubleCollection()
        ' Detail rows are three times taller to leave room for the curves. For example, tbChieuCao
        ' 100 gives rows of 250, or 750 in detail mode.
        Dim hei As Double = If(detail, 7.5 * hi, 2.5 * hi)
        Dim defHei = 2.5 * hi
        For i = 0 To entiCount - 1
            ewidth.Add(defHei)
        Next
        Dim hCollect As New DoubleCollection
        Dim vCollect As New DoubleCollection
        For i = 0 To lnCount - 1
            hCollect.Add(hei)
        Next
        For i = 0 To lnCount - 1
            vCollect.Add(hei)
        Next

        ' After the running sums and the leading 0, vCollect(i) is the top offset of row i and
        ' vCollect(lnCount) is the full height. Three rows of 250 give 0, 250, 500, 750.
        For i = 1 To lnCount - 1
            vCollect(i) += vCollect(i - 1)
        Next
        vCollect.Insert(0, 0)
        For i = 0 To lnCount - 1
            If stt Then
                ' Row 0 is labelled STT even when there is no header, so the first content line
                ' then gets that label; later rows get two-digit numbers such as 01.
                lns(i) = (If(i = 0, "STT" & vbTab, i.ToString("00") & vbTab)) & lns(i)
            End If
            Dim lnArr = lns(i).Split(vbTab)

            For j = 0 To entiCount - 1

                ' Short lines and empty cells leave ents(i, j) as Nothing; such a cell gets no
                ' text and, in row 0, no vertical line.
                If j >= lnArr.Length OrElse lnArr(j) = "" Then Continue For

                Dim dbtext As New DBText
                If sta <> ObjectId.Null Then dbtext.TextStyleId = sta
                dbtext.LayerId = lat
                dbtext.ColorIndex = 256
                If IsNN(xdatas) AndAlso xdatas.Count > i AndAlso IsNN(xdatas(i)) Then
                    dbtext.XData = xdatas(i)
                End If

                ' The cell text is used as field code and evaluated before the text is measured,
                ' so the width reflects the evaluated text.
                Dim f As New Field(lnArr(j))
                f.Evaluate()
                dbtext.SetField(f)
                dbtext.Height = hi

                Dim wid = dbtext.Bounds.Value.Width()
                dbtext.Position = pt
                ' Example with defHei 250 and a measured width of 400: 1.3 × 400 = 520, and
                ' Ceiling(520 / 250) = 3, so the column becomes 750 wide.
                If ewidth(j) < wid * 1.3 Then
                    ewidth(j) = Math.Ceiling(1.3 * wid / defHei) * defHei
                End If

                ents(i, j) = dbtext
            Next

        Next

        For i = 0 To entiCount - 1
            wtr.Add(ewidth(i))
        Next
        ' Like vCollect, wtr becomes prefix sums: wtr(j) is the left edge of column j and
        ' wtr(entiCount) is the total width.
        For i = 1 To entiCount - 1
            wtr(i) += wtr(i - 1)
        Next
        wtr.Insert(0, 0)
        For i = 0 To lnCount - 1
            ' Each row gets only its top rule; the bottom rule of the table is added once while
            ' handling row 0.
            Dim hLine = New Line(New Point3d(pt.X, pt.Y - vCollect(i), 0), New Point3d(pt.X + wtr(entiCount), pt.Y - vCollect(i), 0)) With {.LayerId = la, .ColorIndex = 256}
            ' From the third row on, a row with an empty first cell starts its rule at column
            ' merge, so the first merge columns read as one cell with the row above. merge must
            ' not exceed entiCount.
            If merge > 0 AndAlso i > 1 AndAlso ents(i, 0) Is Nothing Then
                hLine.StartPoint = hLine.StartPoint.Move(wtr(merge), 0, 0)
            End If
            rtn.Add(hLine)
            ' Row 0 also carries the parts drawn once: the title, the right border and the bottom
            ' border.
            If i = 0 Then
                If title <> "" Then
                    Dim titleText As New DBText With {
                        .Height = hi * 1.5,
                        .TextString = title
                    }

                    If sta <> ObjectId.Null Then titleText.TextStyleId = sta
                    titleText.LayerId = lat
                    titleText.ColorIndex = 256
                    Dim tw = titleText.Bounds.Value.Width()
                    Dim th = titleText.Bounds.Value.Height()
                    ' The title is centred over the full width, one text height above the top
                    ' rule; with centre justification the AlignmentPoint set last decides where it
                    ' sits.
                    Dim top = New Point3d(pt.X + 0.5 * wtr(entiCount), pt.Y + th, 0)
                    Dim npt = New Point3d(top.X - 0.5 * tw, top.Y - 0.5 * th, 0)
                    titleText.Position = top
                    titleText.VerticalMode = TextVerticalMode.TextVerticalMid
                    titleText.HorizontalMode = TextHorizontalMode.TextCenter
                    titleText.Position = npt
                    titleText.AlignmentPoint = top
                    rtn.Add(titleText)
                End If
                hLine = New Line(New Point3d(pt.X + wtr(entiCount), pt.Y, 0), New Point3d(pt.X + wtr(entiCount), pt.Y - vCollect(lnCount), 0)) With {.LayerId = la, .ColorIndex = 256}
                rtn.Add(hLine)
                hLine = New Line(New Point3d(pt.X, pt.Y - vCollect(lnCount), 0), New Point3d(pt.X + wtr(entiCount), pt.Y - vCollect(lnCount), 0)) With {.LayerId = la, .ColorIndex = 256}
                rtn.Add(hLine)
            End If

            For j = 0 To entiCount - 1
                If ents(i, j) Is Nothing Then Continue For
                Dim dt = ents(i, j)
                Dim wid = dt.Bounds.Value.Width()
                Dim hgt = dt.Bounds.Value.Height()
                Dim top = pt
                Dim center = pt
                dt.VerticalMode = TextVerticalMode.TextVerticalMid
                Dim v As Double = 0
                ' Header cells and the numbering column are centred. The first column counts as
                ' numbering when stt is set or when its row-0 text is STT or ORDER, in any case.
                If (i = 0 AndAlso header <> "") OrElse (j = 0 AndAlso (stt OrElse (ents(0, j) IsNot Nothing AndAlso (ents(0, j).TextString.ToUpper = "STT" OrElse ents(0, j).TextString.ToUpper = "ORDER")))) Then
                    dt.HorizontalMode = TextHorizontalMode.TextCenter
                    center = New Point3d(pt.X + wtr(j) + 0.5 * ewidth(j), pt.Y - vCollect(i) - 0.5 * hCollect(i), 0)
                    top = New Point3d(center.X - 0.5 * wid, center.Y - 0.5 * hgt, 0)
                Else

                    ' Other cells that parse as numbers are right-aligned at 90% of the column
                    ' width; the rest are left-aligned at 10%.
                    If Double.TryParse(dt.TextString, v) Then
                        dt.HorizontalMode = TextHorizontalMode.TextRight
                        center = New Point3d(pt.X + wtr(j) + 0.9 * ewidth(j), pt.Y - vCollect(i) - 0.5 * hCollect(i), 0)
                        top = New Point3d(center.X - wid, center.Y - 0.5 * hgt, 0)
                    Else
                        dt.HorizontalMode = TextHorizontalMode.TextLeft
                        center = New Point3d(pt.X + wtr(j) + 0.1 * ewidth(j), pt.Y - vCollect(i) - 0.5 * hCollect(i), 0)
                        top = New Point3d(center.X, center.Y - 0.5 * hgt, 0)
                    End If

                End If
                dt.Position = top
                dt.AlignmentPoint = center
                If i = 0 Then
                    ' The left line of column j is drawn only when row 0 has text in that column,
                    ' and it runs the full table height.
                    hLine = New Line(New Point3d(pt.X + wtr(j), pt.Y, 0), New Point3d(pt.X + wtr(j), pt.Y - vCollect(lnCount), 0)) With {.LayerId = la, .ColorIndex = 256}
                    rtn.Add(hLine)
                End If
                rtn.Add(ents(i, j))
            Next
        Next

        ' Curves are used only in detail mode. Curve i goes with content line i, and the table
        ' must have at least three columns because wtr(2) and ewidth(2) are read.
        If IsNN(cvs) AndAlso detail Then
            Dim mx = cvs.Max(Function(x) x.Bounds.Value.Height())
            For i = 0 To lnCount - 1
                If cvs.Count <= i Then Continue For
                Dim c = cvs(i)
                ' Curves that are nearly flat, missing, or no larger than MinArea are skipped.
                If Not (IsNN(c) AndAlso c.Bounds.Value.Height() > 1 AndAlso c.Area > MinArea) Then Continue For
                ' Curve i belongs to content line i, which is table row i + 1 when there is a
                ' header row, and row i otherwise. It is centred in column 2.
                Dim r = If(header <> "", i + 1, i)
                c.TransformBy(Matrix3d.Displacement(c.MiddleCenter.GetVectorTo(New Point3d(pt.X + wtr(2) + 0.5 * ewidth(2), pt.Y - vCollect(r) - 0.5 * hCollect(r), 0))))
                ' Every curve is scaled by the same factor, so the tallest becomes 5 × hi, which
                ' fits inside a 7.5 × hi row. With hi 100 and mx 2000, sc is 0.25.
                Dim sc = (5 * hi) / mx
                c.TransformBy(Matrix3d.Scaling(5 * hi / mx, c.MiddleCenter))
                rtn.Add(c)
                Dim temp As New DBObjectCollection
                c.Explode(temp)
                For Each li As Curve In temp
                    If li.Length < 5 Then Continue For
                    ' Dividing by sc restores the length before scaling. A segment that is 500
                    ' long after scaling by 0.25 is labelled 2000. Segments shorter than 5 drawing
                    ' units after scaling get no label.
                    Dim rd = GenerateRD(li, (li.Length / sc).ToString("0"))
                    If IsNN(rd) Then
                        Dim rdexs = rd.Explode()
                        Dim atx = TryCast(rdexs.OfType(Of Entity).FirstOrDefault(Function(x) IsNN(TryCast(x, MText))), MText)
                        ' Only the MText found in the exploded dimension is kept; the dimension
                        ' itself is used when the explosion yields no MText.
                        rtn.Add(If(atx, rd))
                    End If
                Next
            Next
        End If
        Return rtn
    End Function


    ''' <summary>
    ''' Builds a RotatedDimension aligned with the curve's start-to-end angle that carries txt as
    ''' its override text, and returns it without adding it to a database.
    ''' </summary>
    Function GenerateRD(c As Curve, txt As String, Optional cl As Object = Nothing) As RotatedDimension
        Dim sta As ObjectId = Tbls.Search(HostApplicationServices.WorkingDatabase, "SDIM25", Tbls.TBType.DimStyle)
        Dim a = c.StartPoint.GetAngleTo(c.EndPoint)
        Dim sp As Point3d = c.StartPoint.GetUpperLeft(c.EndPoint)
        Dim ep As Point3d = c.StartPoint.GetLowerRight(c.EndPoint)
        Dim [dim] As New RotatedDimension(a, sp, ep, sp.MidPointTo(ep, 0.5), txt, sta)
        Tbls.SetLayer([dim], LA_DIM)

        Dim hei As Double = Math.Max(0.01, tbChieuCao)
        If hei > 0.001 Then
            ' Dividing by Dimscale makes the plotted text height equal tbChieuCao. For example,
            ' tbChieuCao 100 with Dimscale 50 gives a Dimtxt of 2.
            [dim].Dimtxt = hei
            If [dim].Dimscale > 0.001 Then
                hei /= [dim].Dimscale
                [dim].Dimtxt = hei
            End If

        End If

        ' Clearing the arrow blocks and suppressing both dimension and extension lines leaves
        ' essentially the text visible, which is the part CreateTable extracts.
        [dim].Dimblk1 = ObjectId.Null
        [dim].Dimblk2 = ObjectId.Null
        [dim].Dimblk = ObjectId.Null
        [dim].Dimsd1 = True
        [dim].Dimsd2 = True
        [dim].Dimse1 = True
        [dim].Dimse2 = True
        ' The text gap is at least 10 and grows with tbChieuCao, so it is 50 at a height of 100.
        [dim].Dimgap = Math.Max(10, 0.5 * tbChieuCao)
        Dim cv = If(cl Is Nothing, 0, Mat_Bang_Dam.Maths.CDouble(cl.ToString, 0))
        If cl IsNot Nothing Then
            If TypeOf cl Is WallInfor Then
                cv = CType(cl, WallInfor).B - CType(cl, WallInfor).Dx + 0.5 * [dim].Dimtsz * [dim].Dimscale
            ElseIf TypeOf cl Is ItemSegment Then
                cv = 0.5 * CType(cl, ItemSegment).B + 0.5 * [dim].Dimtsz * [dim].Dimscale
            End If
        End If

        If Not Maths.Eq(cv, 0, 0.1) Then
        End If

        Return [dim]

    End Function
End Module
End Namespace

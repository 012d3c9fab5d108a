' Reads steel bar details that the user picks in the drawing, and turns vertex lists or existing
' curves into tagged polylines on layer LA.TC. GetSteelItem asks for a mark text and then an info
' text. It parses the info text into SteelItem entries and uses the pick position to choose one.
' ReadWpfFrom copies the open WPF panel's values into a SteelInfor. DrawPline builds one polyline.
' The two ConvertPline variants explode the selected curves, erase them, join the pieces, and
' rebuild notes, with FindGhiChu carrying each old curve's note data over to the joined curve.
' Each drawing method locks the document, writes inside one transaction and commits it at the end.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace Shop_Thep_Dam
Module cmdAddSteelManual

    ''' <summary>
    ''' Returns Nothing if either prompt ends with a status other than OK, or if the info text
    ''' yields no number pairs; otherwise returns one parsed entry tagged with the mark text.
    ''' </summary>
    Function GetSteelItem(ed As Editor) As SteelItem
        Dim pnr As PromptNestedEntityResult
        Dim pno = New PromptNestedEntityOptions("" & vbLf & "Chọn text số hiệu thép")
        ' The loop below re-prompts while the picked object's class name does not match "text" or
        ' "att", so nested picks inside blocks are allowed.
        pnr = ed.GetNestedEntity(pno)
        ' => Vòng lặp
        Do While pnr.Status = PromptStatus.OK AndAlso
            Not pnr.ObjectId.ObjectClass.Name.Any({"text", "att"})
            EDs.WriteLine("Please pick text", "")
            pnr = ed.GetNestedEntity(pno)
        Loop

        If pnr.Status <> PromptStatus.OK Then Return Nothing

        Dim text_sh As String
        ' Any accepted pick that is not an mtext is read as DBText, which also covers attributes
        ' because AttributeReference derives from DBText.
        If pnr.ObjectId.ObjectClass.Name.Any({"mtext"}) Then
            text_sh = Clone(Of MText)(pnr.ObjectId).Text
        Else
            text_sh = Clone(Of DBText)(pnr.ObjectId).TextString
        End If

        EDs.WriteLine("Số hiệu: " & text_sh, "")
        Dim pr As Point3d = Point3d.Origin
        pno = New PromptNestedEntityOptions("" & vbLf & "Chọn text thông tin thép")
        pnr = ed.GetNestedEntity(pno)
        ' => Vòng lặp
        Do While pnr.Status = PromptStatus.OK AndAlso
            Not pnr.ObjectId.ObjectClass.Name.Any({"text", "att"})
            EDs.WriteLine("Please pick text", "")
            pnr = ed.GetNestedEntity(pno)
        Loop
        If pnr.Status <> PromptStatus.OK Then Return Nothing
        ' The picked point is taken to WCS and then through the inverse of the nested transform,
        ' which puts it in the same coordinates as the cloned entity's bounds used below.
        pr = pnr.PickedPoint.ToWCS.TransformBy(pnr.Transform.Inverse())
        ' The clone is held as Entity so that Textstring and Bounds work the same for MText and
        ' DBText.
        Dim ent As Entity = CType(If(pnr.ObjectId.ObjectClass.Name.Any({"mtext"}),
                                     CType(Clone(Of MText)(pnr.ObjectId), Object),
                                     CType(Clone(Of DBText)(pnr.ObjectId), Object)),
                                  Entity)
        Dim str As String = Tao_Thep.Ents.Textstring(ent, Nothing)
        ' Each number pair becomes one SteelItem, and every one of them gets the mark text as SH
        ' before the choice is made.
        Dim items = PR_Tool.PointProfileExtensions.ExtractNumberPairs(str)
        For Each st As SteelItem In items
            st.SH = text_sh
        Next
        Dim info As SteelItem = items.FirstOrDefault
        ' Vi tri pickpoint
        If items.IsNN AndAlso items.Count > 0 Then
            ' With two entries, a pick nearer the top-left corner than the top-right gives the
            ' first. For example, with bounds (0,0)-(100,10) and a pick at (30,5), the distances
            ' are 30.4 and 70.2, so the first entry is returned; otherwise the last is returned.
            If items.Count = 2 Then
                If pr.Dist2d(ent.Bounds.Value.TopLeft) < pr.Dist2d(ent.Bounds.Value.TopRight) Then
                    EDs.WriteLine("Thông tin: (" & info.SH & ") " & CStr(info.SL) & "D" & CStr(info.DK), "")
                    Return info
                Else
                    info = items.LastOrDefault
                    EDs.WriteLine("Thông tin: (" & info.SH & ") " & CStr(info.SL) & "D" & CStr(info.DK), "")
                    Return info
                End If
                ' => VI trí 3 
            ElseIf items.Count = 3 Then
                ' With three entries, the nearest of top-left, middle-center and top-right picks
                ' the first, second or third entry. A pick at (55,5) in bounds (0,0)-(100,10) is 5
                ' from (50,5), 55.2 from top-left and 45.3 from top-right, so it returns items(1).
                ' Ties fall through to the last entry.
                If pr.Dist2d(ent.Bounds.Value.TopLeft) < pr.Dist2d(ent.Bounds.Value.TopRight) AndAlso
                    pr.Dist2d(ent.Bounds.Value.TopLeft) < pr.Dist2d(ent.Bounds.Value.MiddleCenter) Then
                    EDs.WriteLine("Thông tin: (" & info.SH & ") " & CStr(info.SL) & "D" & CStr(info.DK), "")
                    Return info
                Else
                    If pr.Dist2d(ent.Bounds.Value.MiddleCenter) < pr.Dist2d(ent.Bounds.Value.TopRight) AndAlso
                       pr.Dist2d(ent.Bounds.Value.MiddleCenter) < pr.Dist2d(ent.Bounds.Value.TopLeft) Then
                        info = items(1)
                        EDs.WriteLine("Thông tin: (" & info.SH & ") " & CStr(info.SL) & "D" & CStr(info.DK), "")
                        Return info
                    Else
                        info = items.LastOrDefault
                        EDs.WriteLine("Thông tin: (" & info.SH & ") " & CStr(info.SL) & "D" & CStr(info.DK), "")
                        Return info
                    End If
                End If
            End If
        End If
        ' A single entry, or more than three, returns the first entry without the position check.
        Return info
    End Function

    ' 1. Doc nhung thong tin can nhap sap UI
    Sub ReadWpfFrom(cl As SteelInfor)
        ' Leaves cl untouched when the panel is not open.
        If MyCommands._ShopThepWPF Is Nothing Then
            Return
        End If
        cl.CauKien = MyCommands._ShopThepWPF.TenCK.Text

        If String.IsNullOrEmpty(cl.SL1) Then
            cl.SL1 = "1"
        End If

        ' SLA is the bar count times the member count, each converted with CInt(1) and clamped to
        ' at least 1. For example, SL1 "3" and a panel count of "2" give "6", and SL1 "0" counts
        ' as 1.
        cl.SLA = (
            Math.Max(cl.SL1.CInt(1), 1) *
            Math.Max(1, MyCommands._ShopThepWPF.SoluongCK.Text.CInt(1))). _
            ToString

    End Sub

    ''' <summary>
    ''' Builds one polyline from pts in the current space, tags it with cl, and creates its note,
    ''' all in a single transaction.
    ''' </summary>
    Public Sub DrawPline(cl As SteelInfor, pts As List(Of Point3d))
        Dim doc = Curs.Document
        Dim ed As Editor = doc.Editor
        Using doc.LockDocument()
            InitContents()
            Dim db As Database = Curs.Database
            Dim oCollect As New ObjectIdCollection
            Using tr As Transaction = Curs.Start(Nothing)
                ' Tham chiếu đến bản vẽ
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                ' When FromVertexs gives Nothing, nothing is added, but the transaction still
                ' commits.
                Dim pline As Polyline = Mat_Bang_Dam.Curves.FromVertexs(pts.ToArray())
                If pline IsNot Nothing Then
                    ' The polyline is added to the database before its layer, color and data are
                    ' set.
                    Dim idNew = pline.ToDatabase(tr, btr)

                    pline.SetLayer("LA.TC")
                    ' Color index 256 means ByLayer, so the polyline shows in the layer's color.
                    pline.ColorIndex = 256 'trinh bay dung chung layer, mau
                    ' FindMatchSteel runs on cl before cl.SaveTo, so the data written to the
                    ' polyline includes whatever the match changed.
                    FindMatchSteel(cl, pline)
                    cl.SaveTo(pline)
                    ' Tao ghi chu ()

                    SteelItemExts.TaoGhiChu(cl, pline, tr, btr, Nothing, False)
                End If

                tr.Commit()
            End Using

        End Using
    End Sub
    ''' <summary>
    ''' Replaces the selected curves with joined polylines tagged with cl, and recreates their notes
    ''' through TaoGhiChu_Shop_Dam with the last argument True.
    ''' </summary>
    Public Sub ConvertPline(cl As SteelInfor, ids As List(Of ObjectId))
        Dim doc = Curs.Document
        Dim ed As Editor = doc.Editor

        Using doc.LockDocument()
            InitContents()
            Dim db As Database = Curs.Database
            ' Collects existing notes (circles, texts and dimensions on the note layers carrying
            ' MIVELIA.TTH.NOTE XData). This runs before the transaction starts, so XoaGhiChu can look
            ' up each source curve's notes.
            Dim pids_filter As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(Curs.Editor,
                 New Object() {0, "Circle,TEXT,DIM*",
                 8, LA_DIM() & "," & LA_TEXT() & "," & LA_KHAC(),
                 -3, 1001, "MIVELIA.TTH.NOTE"})
            Using tr As Transaction = Curs.Start(Nothing)
                ' Tham chiếu đến bản vẽ
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim curves As New List(Of Entity)
                Dim dic_start_resultbufers = New Dictionary(Of Curve, ResultBuffer)
                Dim dic_sub_curves = New Dictionary(Of Curve, List(Of Curve))
                ' Ids are opened for write, including erased objects. Non-curve entities are
                ' erased as well, but they add no pieces.
                For Each id In ids
                    Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite, False, True)
                    If ent.IsNN Then
                        If TypeOf ent Is Curve Then
                            Dim cd_curve As Curve = TryCast(ent, Curve)
                            If cd_curve.IsNN Then
                                Dim subCurves As List(Of Curve) = Mat_Bang_Dam.Curves.Explode(cd_curve).ToList(Of Curve)(Nothing)
                                Dim cdds = Mat_Bang_Dam.EDs.ToXY(Mat_Bang_Dam.Curves.Coordinates(cd_curve))

                                For Each subCurve As Curve In subCurves
                                    ' Exploded pieces of length 1 or less are left out of joining,
                                    ' but they stay in subCurves for the note lookup.
                                    If subCurve.Length > 1 Then
                                        curves.Add(subCurve)

                                    End If

                                Next
                                ' XoaGhiChu returns the curve's note data, which is stored under
                                ' the source curve object. An id listed twice would make both Add
                                ' calls throw.
                                Dim rs = XoaGhiChu(cd_curve, tr, btr, pids_filter)
                                dic_start_resultbufers.Add(cd_curve, rs)
                                dic_sub_curves.Add(cd_curve, subCurves)
                            End If


                        End If
                        ' Each source entity is erased only after its pieces and note data have
                        ' been taken.
                        ent.Erase(True)
                    End If
                Next
                ' The kept pieces pass through RemoveArcs with 0.1 and are then joined by
                ' TryCombine with a 0.01 tolerance. Each resulting curve is then styled and tagged
                ' as in DrawPline.
                Dim combinedCurves As DBObjectCollection = RemoveArcs(curves.ToList(Of Curve)(Nothing), 0.1).TryCombine(False, 0.01)
                For Each pline As Curve In combinedCurves

                    If pline IsNot Nothing Then
                        pline.SetLayer("LA.TC")
                        pline.ColorIndex = 256
                        FindMatchSteel(cl, pline)
                        cl.SaveTo(pline)
                        Dim rs As ResultBuffer = FindGhiChu(pline, dic_start_resultbufers, dic_sub_curves)
                        ' The lookup matches the joined curve to a source curve with note data whose
                        ' pieces lie on it, and gives Nothing when no entry matches.
                        Dim idNew As ObjectId = pline.ToDatabase(tr, btr)
                        ' Tao ghi chu ()
                        SteelItemExts.TaoGhiChu_Shop_Dam(cl, pline, tr, btr, rs, True)
                    End If

                Next
                ' The erasures, new curves and notes are committed together.
                tr.Commit()
            End Using

        End Using
    End Sub

    ' Cho chuc nang tao duong pline thanh thep
    Public Sub ConvertPline_TaoThep(cl As SteelInfor, ids As List(Of ObjectId))
        ' Follows the same steps as ConvertPline, except that notes are made by
        ' TaoGhiChu_Pline_TaoThep with the last argument False.
        Dim doc = Curs.Document
        Dim ed As Editor = doc.Editor

        Using doc.LockDocument()
            InitContents()
            Dim db As Database = Curs.Database
            Dim pids_filter As List(Of ObjectId) = Mat_Bang_Dam.EDs.SelectAll(Curs.Editor,
                 New Object() {0, "Circle,TEXT,DIM*",
                 8, LA_DIM() & "," & LA_TEXT() & "," & LA_KHAC(),
                 -3, 1001, "MIVELIA.TTH.NOTE"})
            Using tr As Transaction = Curs.Start(Nothing)
                ' Tham chiếu đến bản vẽ
                Dim btr As BlockTableRecord = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                Dim curves As New List(Of Entity)
                Dim dic_start_resultbufers = New Dictionary(Of Curve, ResultBuffer)
                Dim dic_sub_curves = New Dictionary(Of Curve, List(Of Curve))
                For Each id In ids
                    Dim ent As Entity = tr.GetObject(id, OpenMode.ForWrite, False, True)
                    If ent.IsNN Then
                        If TypeOf ent Is Curve Then
                            Dim cd_curve As Curve = TryCast(ent, Curve)
                            If cd_curve.IsNN Then
                                Dim subCurves As List(Of Curve) = Mat_Bang_Dam.Curves.Explode(cd_curve).ToList(Of Curve)(Nothing)
                                Dim cdds = Mat_Bang_Dam.EDs.ToXY(Mat_Bang_Dam.Curves.Coordinates(cd_curve))

                                For Each subCurve As Curve In subCurves
                                    If subCurve.Length > 1 Then
                                        curves.Add(subCurve)

                                    End If

                                Next
                                Dim rs = XoaGhiChu(cd_curve, tr, btr, pids_filter)
                                dic_start_resultbufers.Add(cd_curve, rs)
                                dic_sub_curves.Add(cd_curve, subCurves)
                            End If


                        End If
                        ent.Erase(True)
                    End If
                Next
                Dim combinedCurves As DBObjectCollection = RemoveArcs(curves.ToList(Of Curve)(Nothing), 0.1).TryCombine(False, 0.01)
                For Each pline As Curve In combinedCurves

                    If pline IsNot Nothing Then
                        pline.SetLayer("LA.TC")
                        pline.ColorIndex = 256
                        FindMatchSteel(cl, pline)
                        cl.SaveTo(pline)
                        ' Recovers the note data of the source curve whose pieces lie on this
                        ' joined curve.
                        Dim rs As ResultBuffer = FindGhiChu(pline, dic_start_resultbufers, dic_sub_curves)
                        Dim idNew As ObjectId = pline.ToDatabase(tr, btr)
                        ' Tao ghi chu ()
                        SteelItemExts.TaoGhiChu_Pline_TaoThep(cl, pline, tr, btr, rs, False)
                    End If

                Next
                tr.Commit()
            End Using

        End Using
    End Sub

    ''' <summary>
    ''' Matches a joined curve to a source curve by sampling the midpoint, by length, of each
    ''' exploded piece. The first source curve, in dictionary order, with a midpoint within 0.01 of
    ''' pline (not extended) wins. For example, a piece from (0,0) to (10,0) gives (5,0), and a
    ''' joined curve through that point matches.
    ''' </summary>
    Private Function FindGhiChu(pline As Curve, dic As Dictionary(Of Curve, ResultBuffer), subs As Dictionary(Of Curve, List(Of Curve))) As ResultBuffer
        For Each kv In subs
            ' Source curves whose XoaGhiChu result was Nothing are skipped, so they can never
            ' supply note data.
            If dic(kv.Key) Is Nothing Then Continue For
            For Each subCurve As Curve In kv.Value
                Dim pm As Point3d = subCurve.GetPointAtDist(subCurve.Length / 2)
                If pline.GetClosestPointTo(pm, False).DistanceTo(pm) <= 0.01 Then Return dic(kv.Key)
            Next
        Next
        ' No match gives Nothing, and the note call then receives no prior data.
        Return Nothing
    End Function

End Module
End Namespace

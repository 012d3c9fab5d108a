' Registers AutoCAD commands that lay rectangular panels inside a closed slab outline and then
' count the panel regions back into a table. SPIP gets an outline, either by tracing the boundary
' around a picked point or by selecting a curve, and collects any hole curves. It then asks for a
' base point and a direction, passes the outline to ArrangeSorts.ArrangeByStyle and TrimByOutside,
' and saves the resulting regions tagged with sxCAD.PIP.Pan xdata holding the current Number,
' together with arrows, a solid hatch and an optional area label. SPIPManual draws one loose panel
' region by hand. SPIC, SPIC1 and SPIC2 read tagged regions, group them by that xdata value and
' hand each group, split by layer, to cmdPIC. The two shared fields hold the palette and its WPF
' control, and every read of the control is guarded, so the commands also work when the palette
' was never opened.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.MIVELIA_Clone.MIVELIA
Imports vallavan.Mat_Bang_Dam
Imports sxcad.RecSetupData
Imports vallavan.sxBasic
Imports vallavan.Mat_Bang_Tuong

Namespace Panel_in_place

    Public Class MyCommands

        ''' <summary>
        ''' Created once by Lat_SXCAD and kept for the session, so later runs of that command only
        ''' show the same palette again.
        ''' </summary>
        Public Shared _LatSanPaletteSet As Panel_in_place.LatSanPaletteSet
        ''' <summary>
        ''' Stays Nothing until Lat_SXCAD has run. Its text boxes and check boxes supply options to
        ''' the other commands, which is why each use tests it for Nothing first.
        ''' </summary>
        Public Shared _LatSanWPF As vallavan.LatSanWPF

        <CommandMethod("Lat_SXCAD")>
        Public Shared Sub Cautao_tuong_cmd() 'Lat san & cau kien 2D
            If _LatSanWPF Is Nothing Then _LatSanWPF = New vallavan.LatSanWPF
            If _LatSanPaletteSet Is Nothing Then _LatSanPaletteSet = New Panel_in_place.LatSanPaletteSet
            _LatSanPaletteSet.Visible = True
        End Sub

        ''' <summary>
        ''' The three counting commands differ only in the two flags. SPIC gives the short table and
        ''' SPIC1 the table with the shape column. SPIC2 skips the table and lays copies out at a
        ''' picked point through cmdPIC.PICCount, a path where detail is not used.
        ''' </summary>
        <CommandMethod("SPIC", CommandFlags.Session)>
        Public Shared Sub cmdPanelInCounting()
            PanelInCounting(False, True)
        End Sub
        <CommandMethod("SPIC1", CommandFlags.Session)>
        Public Shared Sub cmdPanelInCounting_detail()
            PanelInCounting(True, True)
        End Sub
        <CommandMethod("SPIC2", CommandFlags.Session)>
        Public Shared Sub cmdPanelInCounting_detail_Simple()
            PanelInCounting(True, False)
        End Sub
        Public Shared Sub PanelInCounting(detail As Boolean, simple As Boolean)
            Khoi_Tao_sxcad()
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed = doc.Editor
            ' Only REGION entities are selected, and an empty selection ends the command before
            ' any prompt or transaction.
            Dim ents = Mat_Bang_Dam.EDs.Select(ed, 0, "REGION")
            If ents.Count = 0 Then Exit Sub

            ' The point options are built for both branches but are only prompted in the
            ' non-simple one. There, Enter gives a status other than OK, so the command exits.
            Dim pPtOpts = New PromptPointOptions(vbLf & "Specify destination point")

            pPtOpts.AllowNone = True


            ' The panel sizes are read through Regs.Get with 0.6 passed as the default for both. H
            ' is the height given to every layer except vallaVan.PIP.PAN.FULL1.
            Dim H As Double = Regs.Get("vallaVan\\PIP", "Height", 0.6, Nothing)
            Dim W As Double = Regs.Get("vallaVan\\PIP", "Width", 0.6, Nothing)
            Dim I = 0
            If simple Then


                Dim lst_CutOutBoundary As New List(Of Curve)
                Dim lst_CutOuts As New List(Of String)
                Dim lst_XdataConnect As New List(Of KeyValuePair(Of ItemSegmentType, List(Of ObjectId)))
                Dim cmt As String
                Using tr = Curs.Start(Nothing)
                    ' Regions are opened for write and sorted by ascending area. This gives cmdPIC
                    ' a stable smallest-first order within each group.
                    Dim olds = ents.ToList(Of Region)(tr, OpenMode.ForWrite, Nothing).OrderBy(Function(x) x.Area).ToList

                    Dim assLst As New List(Of KeyValuePair(Of String, List(Of Region)))

                    For Each item As Region In olds
                        ' Regions without this xdata, or with an empty value, join no group. They
                        ' stay in olds and are counted under the loose label after the loop.
                        Dim xd = item.GetXDataForApplication("sxCAD.PIP.Pan")
                        If xd Is Nothing Then Continue For
                        ' Item 0 of an xdata array is the registered application name, so item 1
                        ' is the first stored value: the Number written by SPIP or the text
                        ' written by SPIPManual.
                        Dim config_data = xd.AsArray
                        If config_data.Count() > 1 Then
                            Dim strNum As String = config_data(1).Value.ToString

                            If Not String.IsNullOrEmpty(strNum) Then
                                ' Keys are matched with Maths.Eq, so each distinct value forms one
                                ' group. For example, regions tagged A1, A1 and A2 give two groups
                                ' holding two regions and one region.
                                If assLst.Any(Function(x) Mat_Bang_Dam.Maths.Eq(x.Key, strNum)) Then
                                    assLst.FirstOrDefault(Function(x) Mat_Bang_Dam.Maths.Eq(x.Key, strNum)).Value.Add(item)
                                Else
                                    assLst.Add(New KeyValuePair(Of String, List(Of Region))(strNum, New List(Of Region) From {item}))
                                End If
                            End If
                        End If
                    Next
                    ' Groups are ordered by the number that GetIncrement.ToInt(0) takes from each
                    ' key, so table rows follow the panel numbering rather than the order of
                    ' selection.
                    assLst = assLst.OrderBy(Function(x) x.Key.GetIncrement.ToInt(0)).ToList
                    ' H1 replaces H as the panel height for regions on layer vallaVan.PIP.PAN.FULL1.
                    Dim cach As Double = Regs.Get("vallaVan\\PIP", "H1", 0.6, Nothing)
                    For Each item In assLst
                        Dim lst = item.Value
                        Dim Am = item.Key
                        ' Each group yields up to three row blocks: FULL regions with H and suffix
                        ' V, FULL1 regions with H1 and suffix v, and FULL2 regions with H and
                        ' suffix s. The FULL call is made even when the group holds no FULL
                        ' region.
                        lst_CutOuts.Add(cmdPIC.PICCountSimple(lst.Where(Function(s) Mat_Bang_Dam.Maths.Eq(s.Layer, "vallaVan.PIP.PAN.FULL")).ToList, detail, I, W, H, Am, lst_XdataConnect, lst_CutOutBoundary, "V"))
                        If lst.Any(Function(s) Equals(s.Layer, "vallaVan.PIP.PAN.FULL1")) Then
                            lst_CutOuts.Add(cmdPIC.PICCountSimple(lst.Where(Function(s) Mat_Bang_Dam.Maths.Eq(s.Layer, "vallaVan.PIP.PAN.FULL1")).ToList, detail, I, W, cach, Am, lst_XdataConnect, lst_CutOutBoundary, "v"))
                        End If
                        If lst.Any(Function(s) Equals(s.Layer, "sxCAD.PIP.PAN.FULL2")) Then
                            lst_CutOuts.Add(cmdPIC.PICCountSimple(lst.Where(Function(s) s.Layer.Any("sxCAD.PIP.PAN.FULL2")).ToList, detail, I, W, H, Am, lst_XdataConnect, lst_CutOutBoundary, "s"))
                        End If
                        olds.Remove(lst)
                    Next

                    ' Whatever is still in olds after the grouping loop is counted with the same
                    ' three layer rules under the label Viên lẻ instead of a group key.
                    If olds.Count > 0 Then
                        lst_CutOuts.Add(cmdPIC.PICCountSimple(olds.Where(Function(s) Mat_Bang_Dam.Maths.Eq(s.Layer, "vallaVan.PIP.PAN.FULL")).ToList, detail, I, W, H, "Viên lẻ", lst_XdataConnect, lst_CutOutBoundary, "V"))
                        If olds.Any(Function(s) Equals(s.Layer, "vallaVan.PIP.PAN.FULL1")) Then
                            lst_CutOuts.Add(cmdPIC.PICCountSimple(olds.Where(Function(s) Mat_Bang_Dam.Maths.Eq(s.Layer, "vallaVan.PIP.PAN.FULL1")).ToList, detail, I, W, cach, "Viên lẻ", lst_XdataConnect, lst_CutOutBoundary, "v"))
                        End If
                        If olds.Any(Function(s) Equals(s.Layer, "sxCAD.PIP.PAN.FULL2")) Then
                            lst_CutOuts.Add(cmdPIC.PICCountSimple(olds.Where(Function(s) s.Layer.Any("sxCAD.PIP.PAN.FULL2")).ToList, detail, I, W, H, "Viên lẻ", lst_XdataConnect, lst_CutOutBoundary, "s"))
                        End If
                    End If
                    ' The regions were opened for write, so the commit keeps any changes
                    ' PICCountSimple made to them through this transaction.
                    tr.Commit()
                End Using
                cmt = ""
                ' cmt stays empty and is passed as the table comment. The table is built only when
                ' at least one count block was gathered.
                If lst_CutOuts.Count > 0 Then
                    ' The table height comes from the palette text box, with 0 when the text is
                    ' not a number, and the palette's default 100 when the palette was never opened.
                    JigTables.tbChieuCao = If(_LatSanWPF IsNot Nothing, ToDouble(_LatSanWPF.tbChieuCaoText.Text, 0), 100)
                    ' The application name must be registered in the drawing before xdata can be
                    ' written under it.
                    Xdatas.AddRegApp("vallaVan.MBT.Connect")
                    ' Each connection entry becomes one xdata record keyed by its segment type and
                    ' holding at most its first 30 ObjectIds. Entries that are null or empty map
                    ' to Nothing, so the list keeps one slot per entry.
                    Dim lst_XdataBlockAdd = lst_XdataConnect.Select(Function(x) If(x.IsNN AndAlso x.Value.IsNN AndAlso x.Value.Count > 0, Mat_Bang_Dam.Xdatas.InitXdata("vallaVan.MBT.Connect", x.Key.ToString, x.Value.Take(30).ToList), Nothing)).ToList

                    JigTables.detail = detail
                    ' Rows are joined with line feeds, and the caption uses tabs to match the row
                    ' columns. detail adds the shape column, giving six headings instead of five.
                    Dim cm = String.Join(vbLf, lst_CutOuts)
                    Dim caption = "Tên cấu kiện" & vbTab & "STT" & vbTab & "Số lượng" & vbTab & "L (mm)" & vbTab & "H (mm)"
                    If detail Then
                        caption = "Tên cấu kiện" & vbTab & "STT" & vbTab & "Hình dáng Kích thước" & vbTab & "Số lượng" & vbTab & "L (mm)" & vbTab & "H (mm)"
                    End If
                    ' The inserted table is also given the connection xdata list and the cut-out
                    ' boundaries gathered by the count calls.
                    Dim result = JigTables.InsertTableGetPoint(cm, caption, "BẢNG THỐNG KÊ CẤU KIỆN", cmt, "sxCAD.MBT", False, 1, lst_XdataBlockAdd, lst_CutOutBoundary)
                    If result = PromptStatus.Keyword Then
                    End If
                    ' The same rows also go to the clipboard. An ExternalException, raised for
                    ' example when another process holds the clipboard, is swallowed so that the
                    ' table already inserted is kept.
                    Try
                        System.Windows.Clipboard.SetText(cm)
                    Catch ex As System.Runtime.InteropServices.ExternalException

                    End Try
                End If
            Else
                ' This branch works on clones sorted by area, so the selected regions themselves
                ' are left unchanged.
                Dim lstCls0 As List(Of Region) = MIVELIA_Clone.MIVELIA.Clone(Of Region)(ents, Nothing).OrderBy(Function(x) x.Area).ToList
                Dim pPtRes As PromptPointResult
                pPtRes = ed.GetPoint(pPtOpts)
                If pPtRes.Status <> PromptStatus.OK Then
                    Exit Sub
                End If
                ' The picked point is in the current UCS and is converted to WCS before any
                ' geometry is built from it.
                Dim ptDestination = pPtRes.Value.ToWCS
                If lstCls0.Any(Function(x) Equals(x.Layer, "vallaVan.PIP.PAN.FULL1")) Then
                    Dim cach As Double = Regs.Get("vallaVan\\PIP", "H1", 0.6, Nothing)
                    Dim usablesRaw = lstCls0.Where(Function(x) Not x.Layer.Any("vallaVan.PIP.PAN.FULL1")).ToList
                    cmdPIC.PICCount(usablesRaw, I, W, H, ptDestination)

                    Dim usablesRaw2 = lstCls0.Where(Function(x) x.Layer.Any("vallaVan.PIP.PAN.FULL1")).ToList
                    cmdPIC.PICCount(usablesRaw2, I, W, cach, ptDestination)
                Else
                    cmdPIC.PICCount(lstCls0, I, W, H, ptDestination)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Points come from a polyline jig, and fewer than three vertices cannot enclose an area,
        ''' so the command ends. The closed shape must exceed 1.0 square drawing units before it
        ''' becomes a region.
        ''' </summary>
        <CommandMethod("SPIPManual", CommandFlags.Session)>
        Public Sub PanelInPlaceCommand_Draw_Manual()

            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            Dim ed = doc.Editor
            Dim pts = JigPolyline.GetPolylinePTS(ed, True, False)
            If pts.Count < 3 Then Exit Sub
            Dim pNew = Mat_Bang_Dam.Curves.FromVertexs(pts.ToArray)
            pNew.Closed = True
            If pNew.IsNN AndAlso pNew.Area > 1.0 Then

                Dim outline As Region = pNew.ToRegionSimple
                If outline.IsNN Then

                    ' The layer and the Viên lẻ tag make SPIC count this region as its own group
                    ' named Viên lẻ, in the FULL2 block with suffix s.
                    Tbls.SetLayer(outline, "sxCAD.PIP.PAN.FULL2")
                    Xdatas.AddXdata(outline, "sxCAD.PIP.Pan", "Viên lẻ")
                    outline.ToDatabase()

                End If
            End If

        End Sub
        ''' <summary>
        ''' Control jumps between labels. pickAaa traces a boundary around a picked point,
        ''' pick_select takes a selected curve plus hand-picked holes, and both paths meet at
        ''' boundary_done. A Method value of Select starts directly in selection mode.
        ''' </summary>
        <CommandMethod("SPIP", CommandFlags.Session)>
        Public Sub PanelInPlaceCommand()

            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim db = doc.Database
            Dim ed = doc.Editor

            Dim method = Regs.Get("vallaVan\\PIP", "Method", "Select", Nothing)
            If Equals(method, "Select") Then GoTo pick_select
            Dim outline As Curve = Nothing
            Dim listCutout As New List(Of Curve)

            Dim stPoint As Point3d = Nothing

pickAaa:

            ' choose pick or select polyline
            If _LatSanWPF.IsNN Then
                If Not _LatSanWPF.cbAskPick Is Nothing AndAlso _LatSanWPF.cbAskPick.Text.IsTrue Then
                    If MsgBox("Pick tâm sàn", MsgBoxStyle.YesNoCancel, Defs.Caption) <> MsgBoxResult.Yes Then Exit Sub
                End If
            End If
            ' Select is the default keyword, so pressing Enter at this prompt returns that keyword
            ' and not a point.
            Dim pPtOpts = New PromptPointOptions(vbLf & "Pick internal point: ")
            pPtOpts.Keywords.Add("Select")
            Vars.AddKword(pPtOpts.Keywords, PIPkwords, False)
            pPtOpts.Keywords.Default = "Select"
            Dim pPtRes As PromptPointResult
            pPtRes = ed.GetPoint(pPtOpts)
            ' KwordVoid handles each keyword, and a False result abandons the command. Afterwards
            ' the Method value is read again: if it now contains select, control moves to
            ' selection mode, and if not, the point prompt repeats.
            While pPtRes.Status = PromptStatus.Keyword
                If Not KwordVoid(pPtRes.StringResult) Then
                    Exit Sub
                Else
                    ' Select is passed as the default here and picK in the selection loop. When no
                    ' Method value is stored, a keyword in either loop therefore switches to the
                    ' other mode.
                    If Regs.Get("vallaVan\\PIP", "Method", "Select", Nothing).Any("select") Then
                        GoTo pick_select
                    Else
                        pPtRes = ed.GetPoint(pPtOpts)
                    End If
                End If
            End While
            If pPtRes.Status = PromptStatus.OK Then
                Dim bound = New DBObjectCollection
                ' Island detection is on, so openings inside the slab come back as extra curves.
                ' The largest curve by area becomes the outline and the rest become cut-outs. For
                ' example, a slab with two openings returns three curves: one outline and two
                ' holes.
                bound = ed.TraceBoundary(pPtRes.Value.ToWCS, True)
                If bound.Count = 0 Then
                    Exit Sub
                End If
                outline = bound.OfType(Of Curve).OrderBy(Function(x) x.Area).LastOrDefault
                If bound.Count > 1 Then
                    bound.Remove(outline)
                    listCutout = bound.OfType(Of Curve).ToList
                End If

            Else
                'No pick tra ve
                Exit Sub
            End If
            GoTo boundary_done

pick_select:

            If _LatSanWPF.IsNN Then
                If Not _LatSanWPF.cbAskPick Is Nothing AndAlso _LatSanWPF.cbAskPick.Text.IsTrue Then
                    If MsgBox("Chọn đường norlazo kín sàn", MsgBoxStyle.YesNoCancel, Defs.Caption) <> MsgBoxResult.Yes Then Exit Sub
                End If
            End If

            ' Passing True to AddAllowedClass requires an exact class match, so only these four
            ' entity types can be picked.
            Dim options = New PromptEntityOptions(vbLf & "Select boundary (Polyline/Circle/Ellipse/Region): ")
            options.Keywords.Add("picK")
            Vars.AddKword(options.Keywords, PIPkwords, False)
            options.Keywords.Default = "picK"
            options.SetRejectMessage("Chỉ nhận Polyline / Circle / Ellipse / Region")
            options.AddAllowedClass(GetType(Polyline), True)
            options.AddAllowedClass(GetType(Circle), True)
            options.AddAllowedClass(GetType(Ellipse), True)
            options.AddAllowedClass(GetType(Region), True)
            Dim res = ed.GetEntity(options)

            While res.Status = PromptStatus.Keyword
                If Not KwordVoid(res.StringResult) Then
                    Exit Sub
                Else
                    If Regs.Get("vallaVan\\PIP", "Method", "picK", Nothing).Any("pick") Then
                        GoTo pickAaa
                    Else
                        res = ed.GetEntity(options)
                    End If
                End If
            End While
            If res.Status = PromptStatus.OK Then
                listCutout = New List(Of Curve)
                Using tr = db.TransactionManager.StartTransaction
                    ' The selected entity is normalized into a separate curve, so the drawing
                    ' object is only read. Leaving the Using block early disposes the read-only
                    ' transaction without losing anything.
                    outline = PIP_NormalizeBoundary(TryCast(tr.GetObject(res.ObjectId, OpenMode.ForRead), Entity))
                    If outline Is Nothing Then
                        EDs.WriteLine("Không tạo được đường norlazo từ đối tượng đã chọn.", "")
                        Exit Sub
                    End If
                    ' The region is built only as a check. An outline that cannot become a region,
                    ' or whose area is almost zero, ends the command.
                    Dim outLineR = outline.ToRegionSimple()
                    If outLineR Is Nothing Then
                        EDs.WriteLine("Error with selected polyline. Select the other one... ", "")
                        Exit Sub
                    End If
                    If outline.Area < 0.00001 Then
                        Exit Sub
                    End If
                    tr.Commit()
                End Using
                ed.WriteMessage(vbLf & "Chọn các ô thủng cần trừ (Enter nếu không có):")
                ' Holes are asked for one at a time until the prompt returns anything other than
                ' OK, which includes Enter (allowed by AllowNone) and Escape.
                While True
                    Dim cutOpt = New PromptEntityOptions(vbLf & "Chọn ô thủng (Enter = xong): ")
                    cutOpt.SetRejectMessage("Chỉ nhận Polyline / Circle / Ellipse / Region")
                    cutOpt.AddAllowedClass(GetType(Polyline), True)
                    cutOpt.AddAllowedClass(GetType(Circle), True)
                    cutOpt.AddAllowedClass(GetType(Ellipse), True)
                    cutOpt.AddAllowedClass(GetType(Region), True)
                    cutOpt.AllowNone = True
                    Dim resHole = ed.GetEntity(cutOpt)

                    If resHole.Status = PromptStatus.OK Then
                        Using trH As Transaction = db.TransactionManager.StartTransaction()
                            Dim holeCurve As Curve = PIP_NormalizeBoundary(TryCast(trH.GetObject(resHole.ObjectId, OpenMode.ForRead), Entity))
                            trH.Commit()
                            ' A hole is kept only when normalization gives a curve enclosing more
                            ' than 0.00001 square units, and the running count is echoed after
                            ' each one.
                            If holeCurve IsNot Nothing AndAlso holeCurve.Area > 0.00001 Then
                                listCutout.Add(holeCurve)
                                ed.WriteMessage(vbLf & "Đã thêm ô thủng #" & listCutout.Count & ".")
                            Else
                                ed.WriteMessage(vbLf & "Bỏ qua (không tạo được vùng kín).")
                            End If
                        End Using
                    Else
                        Exit While
                    End If
                End While
            Else
                Exit Sub
            End If

boundary_done:
            If outline Is Nothing Then
                Exit Sub
            Else
                ' The centre of the outline anchors the area label that is placed after the
                ' layout.
                stPoint = outline.MiddleCenter
            End If

            Dim H As Double = Regs.Get("vallaVan\\PIP", "Height", 0.6, Nothing)
            Dim W As Double = Regs.Get("vallaVan\\PIP", "Width", 0.6, Nothing)
            ' A coloured copy of the outline is drawn as a guide while the first panel and
            ' direction are picked. It is deleted after the layout is committed, or when a prompt
            ' is cancelled or a large count is declined.
            Dim outline2 As Curve = TryCast(outline.Clone, Curve)
            Tbls.SetLayer(outline2, "MIVELIA.PIP.BOUNDARY")
            outline2.ColorIndex = 30
            Dim tmpEnt As ObjectId = outline2.ToDatabase
            Dim areaMat = outline.Area
            ed.WriteMessage(vbLf & "Total Area = " & areaMat.ToString("0.000"))
            ed.WriteMessage(vbLf & "Dimension: Width=" & W.ToString & " / Height=" & H.ToString)

            ' request a message before asking pick
            If _LatSanWPF.IsNN AndAlso Not _LatSanWPF.cbAskDirection Is Nothing AndAlso _LatSanWPF.cbAskDirection.Text.IsTrue Then
                If MsgBox("Pick chọn viên đầu tiên và hướng", MsgBoxStyle.YesNoCancel, Defs.Caption) <> MsgBoxResult.Yes Then
                    Utils.Delete(tmpEnt)
                    Exit Sub
                End If
            End If
            ' Keywords handled while the base point is asked for keep the prompt open. A False
            ' result from KwordVoid, or any status other than a point, removes the guide outline
            ' and ends the command.
            Dim pPtOpts2 As New PromptPointOptions(vbLf & "Specify base point: ")
            Vars.AddKword(pPtOpts2.Keywords, PIPkwords, False)
            pPtOpts2.UseBasePoint = False
            Dim pPtRes2 As PromptPointResult
            Dim startPT As Point3d
            Dim endPT As Point3d
            pPtRes2 = ed.GetPoint(pPtOpts2)
            While pPtRes2.Status = PromptStatus.Keyword
                If Not KwordVoid(pPtRes2.StringResult) Then
                    Utils.Delete(tmpEnt)
                    Exit Sub
                Else
                    pPtRes2 = ed.GetPoint(pPtOpts2)
                End If
            End While
            If pPtRes2.Status <> PromptStatus.OK Then
                Utils.Delete(tmpEnt)
                Exit Sub
            End If
            startPT = pPtRes2.Value.ToWCS

            ' The second prompt rubber-bands from the base point, and the vector from the base
            ' point to this point sets the panel direction.
            pPtOpts2.Message = vbLf & "Specify second point: "
            pPtOpts2.UseBasePoint = True
            pPtOpts2.BasePoint = startPT.ToWCS
            pPtRes2 = ed.GetPoint(pPtOpts2)
            If pPtRes2.Status <> PromptStatus.OK Then
                Utils.Delete(tmpEnt)
                Exit Sub
            End If
            endPT = pPtRes2.Value.ToWCS
            ' Coincident points give no direction, so the command ends.
            If startPT.DistanceTo(endPT) < 0.00000001 Then Exit Sub
            ' The sizes are read again here, so values stored while the prompts were open are the
            ' ones used for the layout.
            H = Regs.Get("vallaVan\\PIP", "Height", 0.6, Nothing)
            W = Regs.Get("vallaVan\\PIP", "Width", 0.6, Nothing)
            ' The estimated panel count is area divided by panel area. For example, 5000 square
            ' units with 0.6 by 0.6 panels gives about 13889, which is above 10000, so the user
            ' must confirm.
            If areaMat / (H * W) > 10000 Then
                If MsgBox("Số lượng quá lớn. Bạn có muốn tiếp tục hay không? ", MsgBoxStyle.YesNoCancel, Defs.Caption) <> MsgBoxResult.Yes Then
                    Utils.Delete(tmpEnt)
                    Exit Sub
                End If
            End If
            Dim middlePoint As Point3d = startPT.ToWCS

            Dim ePt = endPT.ToWCS
            ' The stored style string is turned into an ArrangeStyle, with Single as the fallback.
            Dim arrStyle = Regs.Get("vallaVan\\PIP", "ArrangeStyle", ArrangeStyle.Single.ToString, Nothing).ToEnum(ArrangeStyle.Single)
            Dim entityCollection = ArrangeSorts.ArrangeByStyle(outline, middlePoint, ePt, arrStyle)
            If entityCollection.Count = 0 Then
                Exit Sub
            End If

            Dim Style2 = False

            If Style2 = True Then
                DatabaseExtensions.ToDatabase(entityCollection)
            Else

                ' The area label is shown unless the stored value equals False in any letter case.
                ' For example, false hides it while 0 still shows it.
                Dim DienTich As Boolean = Not String.Equals(Regs.Get("vallaVan\\PIP", "HienThiDienTich", "True", Nothing), "False", StringComparison.OrdinalIgnoreCase)
                Using tr = db.TransactionManager.StartTransaction

                    Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim middleT As New DBObjectCollection
                    Dim lstCurve As New List(Of Curve)
                    Dim lstNewRegions As New List(Of Region)
                    Dim OK As Boolean = True
                    ' TrimByOutside is given the arranged panels, the outline and the holes. It
                    ' fills lstCurve and lstNewRegions and returns a new outline. The number of
                    ' curves becomes the Max count printed in the label.
                    Dim newOutline = TrimByOutside(entityCollection, outline, If(listCutout, New List(Of Curve)), lstCurve, lstNewRegions)
                    Dim countRec = lstCurve.Count
                    For Each item In lstNewRegions
                        ' Every new region is tagged with the current Number, and this tag is the
                        ' value SPIC later groups by.
                        Xdatas.AddXdata(item, "sxCAD.PIP.Pan", Number)
                        item.ToDatabase(tr, btr)
                    Next
                    ' The returned outline is saved only when its area is above 0.001, so empty
                    ' leftovers are not added.
                    If newOutline IsNot Nothing AndAlso newOutline.Area > 0.001 Then
                        btr.AppendEntity(newOutline)
                        tr.AddNewlyCreatedDBObject(newOutline, True)
                    End If

                    If lstCurve IsNot Nothing AndAlso lstNewRegions.Count > 0 AndAlso lstCurve.Count > 0 Then
                        ' The marker panel is the curve whose centre lies within 2 times the
                        ' larger size of the base point, choosing the one with the vertex closest
                        ' to that point. For 600 by 600 panels that radius is 1200. If none
                        ' qualifies, the curve with the nearest centre is used.
                        Dim lstHatch As Curve = lstCurve.Where(Function(x) x.MiddleCenter.Dist2d(middlePoint) < 2 * Math.Max(W, H)).OrderBy(Function(x) middlePoint.Dist2d(middlePoint.Near(x.Coordinates))).FirstOrDefault
                        If lstHatch Is Nothing Then
                            lstHatch = lstCurve.OrderBy(Function(x) x.MiddleCenter.Dist2d(middlePoint)).FirstOrDefault
                        End If

                        If lstHatch IsNot Nothing Then
                            ' The marker outline is offset by 0.125 times (W plus H), which is 150
                            ' for 600 by 600 panels, and drawn 24 wide in that case. When no
                            ' offset is produced, the curve itself is used.
                            Dim cur = lstHatch.GetFirstOffset(0.125 * (W + H))
                            If cur Is Nothing Then cur = lstHatch
                            If cur IsNot Nothing Then
                                cur.ColorIndex = 4
                                Dim cur2 = TryCast(cur, Polyline)
                                If cur2 IsNot Nothing Then
                                    cur2.ConstantWidth = 0.02 * (W + H)
                                End If
                                cur.ToDatabase(tr, btr)
                                ' direction follows the picked base-to-second-point line and
                                ' direction1 is that line turned 90 degrees about Z. The anchor
                                ' moves to the marker vertex farthest from the outline centre, and
                                ' each vector is reversed if it points away from that centre, so
                                ' both arrows face into the slab.
                                Dim direction = middlePoint.GetVectorTo(ePt).GetNormal
                                Dim direction1 = direction.RotateBy(Math.PI / 2, Vector3d.ZAxis)
                                middlePoint = outline.MiddleCenter.Far(lstHatch.Coordinates.OfType(Of Point3d))
                                If outline.MiddleCenter.Dist2d(middlePoint + direction) > outline.MiddleCenter.Dist2d(middlePoint - direction) Then direction = direction.RotateBy(Math.PI, Vector3d.ZAxis)
                                If outline.MiddleCenter.Dist2d(middlePoint + direction1) > outline.MiddleCenter.Dist2d(middlePoint - direction1) Then direction1 = direction1.RotateBy(Math.PI, Vector3d.ZAxis)
                                ' The width arrow runs from W plus 0.25 times the smaller size to
                                ' W plus 1.25 times it along direction, then shifts half the
                                ' smaller size sideways. For 600 by 600 panels that is 750 to
                                ' 1350, shifted 300. The height arrow mirrors this along
                                ' direction1.
                                Dim ArrowW = CreateArrow(middlePoint + direction * (W + 0.25 * Math.Min(H, W)), middlePoint + direction * (W + 1.25 * Math.Min(H, W)), 45, 35, 10, False)
                                ArrowW.ColorIndex = 4
                                AddColumnItems.Move(ArrowW, direction1 * 0.5 * Math.Min(H, W))
                                Tbls.SetLayer(ArrowW, "sxCAD.PIP.PAN.PLINE")
                                ArrowW.ToDatabase(tr, btr)
                                Dim ArrowH = CreateArrow(middlePoint + direction1 * (H + 0.25 * Math.Min(H, W)), middlePoint + direction1 * (H + 1.25 * Math.Min(H, W)), 45, 35, 10, False)
                                ArrowH.ColorIndex = 4
                                Tbls.SetLayer(ArrowH, "sxCAD.PIP.PAN.PLINE")
                                AddColumnItems.Move(ArrowH, direction * 0.5 * Math.Min(H, W))
                                ArrowH.ToDatabase(tr, btr)
                            End If
                        End If
                        If OK = False Then
                            lstCurve.ToDatabase(tr, btr)
                        End If
                        ' A hatch needs the boundary's ObjectId, so it is made only when the
                        ' chosen curve is already in the database.
                        If lstHatch IsNot Nothing AndAlso lstHatch.ObjectId <> ObjectId.Null Then
                            AddHatchs.NewHatch(lstHatch.ObjectId, tr, btr, "SOLID", 30, 1, 0)
                        End If

                        If DienTich Then
                            Dim extents3d As Extents3d = New Extents3d
                            Dim lstCls2 As New List(Of Entity)
                            Dim mtxt = New DBText

                            ' The stored text height is floored at 0.01. This first line is later
                            ' drawn at half that height, 1.5 heights below the label anchor.
                            mtxt.Height = Math.Max(0.01, Regs.Get("vallaVan\\PIP", "TextHeight", 100.0, Nothing).ToDouble(0))
                            mtxt.ColorIndex = 4

                            ' When W plus H exceeds 10, the sizes are taken as millimetres and
                            ' shown in metres and square metres. For example, 20 panels of 600 by
                            ' 600 read Max:20pcs*0.60*0.60=7.20m2. Otherwise the raw values are
                            ' printed.
                            mtxt.TextString = If((W + H > 10), "Max:" & countRec.ToString & "pcs*" & (0.001 * W).ToString("0.00") & (0.001 * H).ToString("*0.00") & (countRec * W * H * 0.000001).ToString("=0.00m2") & (0.000001 * outline.Area).ToString("/Total:0.00m2"), "Max:" & countRec.ToString & "pcs*" & W.ToString("0.00") & H.ToString("*0.00") & (countRec * W * H).ToString("=0.00m2") & outline.Area.ToString("/Total:0.00m2"))
                            EDs.WriteLine(mtxt.TextString, "")
                            mtxt.Position = stPoint
                            Tbls.SetLayer(mtxt, "sxCAD.PIP.TEXT")
                            mtxt.HorizontalMode = TextHorizontalMode.TextCenter
                            mtxt.VerticalMode = TextVerticalMode.TextVerticalMid
                            ' With centred modes, DBText places itself by AlignmentPoint, and
                            ' AdjustAlignment recalculates Position from it once the text has
                            ' database defaults.
                            mtxt.AlignmentPoint = stPoint.Move(0.0, -1.5 * mtxt.Height, 0.0)
                            With mtxt
                                .Height = .Height * 0.5
                            End With
                            mtxt.SetDatabaseDefaults()
                            mtxt.AdjustAlignment(db)
                            ' The count line always goes to the command line, but it joins the
                            ' framed label only when Summary is true. Summary is read under its
                            ' own key path.
                            Dim Summary = Regs.Get("sxCAD\\PIP", "Summary", False, Nothing).IsTrue
                            If Summary = True Then

                                extents3d.AddExtents(CType(mtxt, Drawable).Bounds.Value)
                                lstCls2.Add(mtxt)

                            End If

                            ' The area line is a clone with the height doubled back to the full
                            ' text height, centred on the anchor. It uses the same millimetre rule
                            ' as the count line.
                            mtxt = TryCast(mtxt.Clone, DBText)
                            mtxt.ColorIndex = 4

                            Tbls.SetLayer(mtxt, "sxCAD.PIP.TEXT.S")
                            With mtxt
                                .Height = .Height * 2
                            End With
                            mtxt.TextString = If(Defs.Vie, "S=", "Area=") & If((W + H > 10), (0.000001 * outline.Area).ToString("0.00m2"), outline.Area.ToString("0.00m2"))
                            mtxt.AlignmentPoint = stPoint
                            mtxt.SetDatabaseDefaults()
                            mtxt.AdjustAlignment(db)
                            extents3d.AddExtents(CType(mtxt, Drawable).Bounds.Value)
                            lstCls2.Add(mtxt)

                            ' The number line shows the Number used for this layout. Number is
                            ' then advanced with Increase(1), and the palette prefix box is
                            ' updated so the next SPIP run continues the sequence.
                            mtxt = TryCast(mtxt.Clone, DBText)
                            mtxt.TextString = If(Defs.Vie, "STT ", "No ") & Number
                            Tbls.SetLayer(mtxt, "sxCAD.PIP.TEXT.STT")
                            mtxt.ColorIndex = 60
                            Number = Number.Increase(1)
                            If _LatSanWPF.IsNN Then
                                _LatSanWPF.tbTienTo.Text = Number
                            End If
                            mtxt.AlignmentPoint = stPoint.Move(0.0, 2 * mtxt.Height, 0.0)
                            mtxt.SetDatabaseDefaults()
                            mtxt.AdjustAlignment(db)
                            lstCls2.Add(mtxt)
                            extents3d.AddExtents(CType(mtxt, Drawable).Bounds.Value)

                            ' The frame is the extents of the included texts, offset by 0.2 text
                            ' heights, with rounded corners. Points sampled along it give the
                            ' wipeout a polygon that follows those corners.
                            Dim plineSum = Utils.GetOffset(extents3d, 0.2 * mtxt.Height).ToRoundedPolyline(90)
                            plineSum.ColorIndex = 60

                            Dim Pts2dC = plineSum.DividePts(0.002 * plineSum.Length, 10).To2d
                            Dim wipS = New Wipeout
                            wipS.SetDatabaseDefaults()
                            Tbls.SetLayer(wipS, "sxCAD.PIP.PAN.PLINE")
                            wipS.SetFrom(Pts2dC, Vector3d.ZAxis)
                            ' The wipeout is inserted first, so it is appended before the texts
                            ' and lies beneath them in draw order while hiding the hatch and
                            ' panels behind the label.
                            lstCls2.Insert(0, wipS)
                            lstCls2.Add(plineSum)
                            lstCls2.ToDatabase(tr, btr)
                        Else

                            ' Without a label, Number still advances, so the numbering stays in
                            ' step with the layouts drawn.
                            Number = Number.Increase(1)
                            If _LatSanWPF.IsNN Then
                                _LatSanWPF.tbTienTo.Text = Number
                            End If
                        End If
                    End If
                    tr.Commit()
                End Using
                ' The guide outline is removed only after the layout transaction has committed.
                Utils.Delete(tmpEnt)
                EDs.WriteLine("www.panel-tools.example", "")
            End If

        End Sub

        ''' <summary>
        ''' The WCS point is transformed by the inverse of the current UCS before tracing. The last
        ''' curve in the traced collection is returned, or Nothing when the trace finds no boundary.
        ''' </summary>
        Public Shared Function lhTraceBoundary(ByVal WCS_pt As Point3d, ByVal ed As Editor) As DBObject
            Dim Col As DBObjectCollection = New DBObjectCollection
            Dim Bound As DBObject
            Col = ed.TraceBoundary(WCS_pt.TransformBy(ed.CurrentUserCoordinateSystem.Inverse), True)
            If Col.Count > 0 Then
                Bound = Col(Col.Count - 1)
            Else
                Bound = Nothing
            End If
            Return Bound
        End Function

        ''' <summary>
        ''' Turns a picked entity into a single closed curve that does not belong to the database.
        ''' Polylines are cloned and regions are converted with ToPolylineSingle. Other curves, such
        ''' as a circle or an ellipse, are tried as a region and then a polyline, falling back to a
        ''' plain clone. Entities of any other kind return Nothing.
        ''' </summary>
        Public Shared Function PIP_NormalizeBoundary(ByVal ent As Entity) As Curve
            If ent Is Nothing Then Return Nothing

            If TypeOf ent Is Polyline OrElse TypeOf ent Is Polyline2d Then
                Return TryCast(ent.Clone(), Curve)
            Else
                ' A Region is not a Curve, so it has to be caught before the curve cast below.
                Dim reg = TryCast(ent, Region)
                If reg IsNot Nothing Then
                    Return reg.ToPolylineSingle()
                End If

                Dim crv As Curve = TryCast(ent, Curve)
                If crv IsNot Nothing Then
                    Try
                        Dim objs As New DBObjectCollection()
                        ' The region is built from a clone, so the source entity, opened for read,
                        ' is never modified.
                        objs.Add(CType(crv.Clone(), Curve))
                        Dim regions = Region.CreateFromCurves(objs)
                        If regions IsNot Nothing AndAlso regions.Count > 0 Then
                            Dim r = TryCast(regions(0), Region)
                            If r IsNot Nothing Then
                                Dim pline = r.ToPolylineSingle()
                                If pline IsNot Nothing Then
                                    Return pline
                                End If
                            End If
                        End If
                    Catch
                    End Try
                    Return TryCast(crv.Clone(), Curve)
                End If

                Return Nothing
            End If

        End Function


    End Class
End Namespace

' AutoCAD commands that create, edit, annotate and delete steel bars drawn either as curves or as
' library block references, with bar data read and written through SteelInfor.
' Tao_Thep_Tu_Polyline matches a picked curve's shape to a template block name and hands a
' SteelInfor to the WPF form. SaveSteel_Click writes the edited data back onto the curve or swaps
' the block. TaoGhiChu draws circle and text notes tagged with "MIVELIA.TTH.NOTE" xdata. The save
' and delete routines find those notes by comparing the third xdata value with the bar's handle
' string. InitBLocks loads missing block definitions from a drawing embedded as a resource.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Internal
Imports System.IO
Namespace Tao_Thep
    Module TaoThepVoids
        ''' <summary>
        ''' Returns the folder of the running assembly, which InitBLocks uses as the temporary
        ''' location for the library drawing.
        ''' </summary>
        Function GetPath() As String
            Dim codeBase As String = System.Reflection.Assembly.GetExecutingAssembly().Location
            Dim rootFolder = Path.GetDirectoryName(codeBase)
            Return rootFolder
        End Function
        Sub InitBLocks()
            ' The import only runs when no file of this name exists in that folder; if one is
            ' already there, nothing is imported.
            Dim sp = GetPath() & "\Thu vien.dwg"
            If Not File.Exists(sp) Then
                Try
                    ' The embedded bytes are written to disk so InitialDWG can read them as a
                    ' drawing file, and the file is deleted once the import returns.
                    File.WriteAllBytes(sp, My.Resources.ThuVien)
                    InitialDWG(sp, True, True, True)
                    'Erase file
                    File.Delete(sp)
                Catch exx As System.Exception
                    ' Any failure in writing, importing or deleting is only reported on the active
                    ' document's command line, so callers must search for the block again to learn
                    ' whether it loaded.
                    Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                    Dim de As Editor = doc.Editor
                    de.WriteMessage(vbLf & "Error: " & exx.Message)
                End Try
            End If
        End Sub
        ''' <summary>
        ''' Applies CurrentSteel to the entity with this id inside one transaction; a curve is
        ''' restyled and its notes are refreshed, while a block reference is either updated in place
        ''' or replaced by the block CurrentSteel names.
        ''' </summary>
        Sub SaveSteel_Click(ByVal CurrentSteel As SteelInfor, ByVal ObjectId As ObjectId)
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Using doc.LockDocument
                Dim ed = doc.Editor
                ' Every note carrying the app's xdata is collected before the transaction opens;
                ' only the curve branch uses them, and a non-OK status just skips the refresh.
                Dim tes = ed.SelectAll(New SelectionFilter({New TypedValue(DxfCode.XDataStart), New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.TTH.NOTE")}))
                Dim adb = doc.Database
                Using tr = adb.TransactionManager.StartTransaction
                    Dim En = TryCast(tr.GetObject(ObjectId, OpenMode.ForWrite), Entity)
                    Dim cv = TryCast(En, Curve)
                    Dim br = TryCast(En, BlockReference)
                    If cv IsNot Nothing Then
                        SetLayer(cv, "LA.TC")
                        ' Colour index 256 is ByLayer, so the curve takes the colour of layer
                        ' LA.TC.
                        cv.ColorIndex = 256
                        CurrentSteel.SaveTo(En)
                        If tes.Status = PromptStatus.OK Then
                            For Each es In tes.Value
                                Dim ent = TryCast(tr.GetObject(es.ObjectId, OpenMode.ForWrite), Entity)
                                Dim rb = ent.GetXDataForApplication("MIVELIA.TTH.NOTE")
                                Dim t = TryCast(ent, DBText)
                                If rb IsNot Nothing AndAlso t IsNot Nothing Then
                                    Dim val = rb.AsArray
                                    ' Values are read by index: 0 holds the application name, 1
                                    ' the note code and 2 the handle text, so anything shorter is
                                    ' ignored.
                                    If val.Length > 2 Then
                                        Dim CAD_ID As String = val(1).Value.ToString
                                        Dim hands As String = val(2).Value.ToString
                                        If En.Handle.ToString = hands Then
                                            ' The code chooses which text is rewritten, matching
                                            ' how TaoGhiChu builds them: "SH" gets the bar mark,
                                            ' "SL1DK" gets quantity, the %%c diameter symbol and
                                            ' the diameter.
                                            If CAD_ID.Any("SH") Then
                                                t.TextString = CurrentSteel.SH
                                            ElseIf CAD_ID.Any("SL1DK") Then
                                                t.TextString = CurrentSteel.SL1 & "%%c" & CurrentSteel.DK
                                            End If
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    ElseIf br IsNot Nothing Then
                        'On block ------------------------------------
                        Dim modspace = TryCast(tr.GetObject(adb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        Dim loca As Point3d = br.Position
                        Dim cks = GetCaukiens(loca, tr)
                        Dim ck As New DBObjectCollection
                        Dim currentHeight = Defs.GetHeight(br, "")
                        Dim currentBlockname = br.RealName
                        ' With an unchanged block name, only the data and the non-constant
                        ' attributes are updated; a tag for which GetProperty returns Nothing ends
                        ' up as an empty string.
                        If currentBlockname = CurrentSteel.Block Then
                            CurrentSteel.SaveTo(br)
                            For Each thuoc In br.AttributeCollection
                                Dim objId As ObjectId = CType(thuoc, ObjectId)
                                Dim attref = TryCast(tr.GetObject(objId, OpenMode.ForWrite), AttributeReference)
                                If attref.IsConstant Then Continue For
                                '----------------------Change
                                Dim str = CurrentSteel.GetProperty(attref.Tag)
                                DirectCast(attref, DBText).TextString = If(str Is Nothing, "", str.ToString)
                            Next
                        Else
                            ' For a different block name, the definition is looked up and, if
                            ' missing, the library is imported once and searched again; if it is
                            ' still missing, nothing changes and the old reference stays.
                            Dim idBlock As ObjectId = Tbls.Search(adb, CurrentSteel.Block, Tbls.TBType.Block)
                            If idBlock = ObjectId.Null Then
                                InitBLocks()
                                idBlock = Tbls.Search(adb, CurrentSteel.Block, Tbls.TBType.Block)
                            End If
                            If idBlock <> ObjectId.Null Then
                                ' The replacement is placed at the old insertion point on LA.DUT,
                                ' and the attribute references returned by Initial are filled by
                                ' tag.
                                Dim ent As New BlockReference(br.Position, idBlock)
                                ent.ToDatabase(tr, modspace)
                                SetLayer(ent, "LA.DUT")
                                CurrentSteel.SaveTo(ent)
                                Dim objs = ent.Initial(tr, Nothing)
                                Dim newHeight = Defs.GetHeight(ent, CurrentSteel.Block)
                                For Each attref In objs
                                    '----------------------Change
                                    Dim str = CurrentSteel.GetProperty(attref.Tag)
                                    DirectCast(attref, DBText).TextString = If(str Is Nothing, "", str.ToString)
                                Next
                                ' If the heights differ by more than 0.1, the enclosing component
                                ' is stretched. For example, an old height of 300 and a new height
                                ' of 450 give deltaHeight 150 and a displacement of (0,-150,0), so
                                ' the items below move down 150 and the component's Height grows
                                ' by 150.
                                If Not Eq(newHeight, currentHeight, 0.1) Then
                                    Dim deltaHeight = newHeight - currentHeight
                                    ' The component is the first one whose extents contain the
                                    ' insertion point in X, with its Y range shifted down by 1.
                                    ' Extents from Y 0 to 1000 therefore accept points between -1
                                    ' and 999.
                                    Dim ck0 = cks.FirstOrDefault(Function(x)
                                                                     Return Inside(loca.X, x.Extents3d.MinPoint.X, x.Extents3d.MaxPoint.X) _
                                                                         AndAlso Inside(loca.Y, x.Extents3d.MinPoint.Y - 1, x.Extents3d.MaxPoint.Y - 1)
                                                                 End Function)
                                    Dim vecDich = Matrix3d.Displacement(New Vector3d(0, -deltaHeight, 0))
                                    If ck0 IsNot Nothing Then
                                        ' These lines at the bar's own level are only counted for
                                        ' the log message.
                                        Dim lines = From s In ck0.Lines Where Eq(s.StartPoint.Y, br.Position.Y, 0.1)
                                        Princ("bSaveSteel_Click br.Position=" & br.Position.ToString & " " & lines.Count, "")
                                        For Each s In lines
                                        Next
                                        ' ent still sits at br.Position here, so this selects bars
                                        ' in the same column (X within 0.1) lying more than 1 unit
                                        ' below the edited one.
                                        Dim theps = From s In ck0.Theps Where s.Position.Y < ent.Position.Y - 1 AndAlso Eq(s.Position.X, br.Position.X, 0.1)
                                        For Each p In theps
                                            p.TransformBy(vecDich)
                                        Next
                                        ' The +1 bound also takes in lines starting at the edited
                                        ' bar's own level, so they shift together with everything
                                        ' below.
                                        Dim Lines1 = From s In ck0.Lines Where s.StartPoint.Y < br.Position.Y + 1 AndAlso Eq(s.StartPoint.X, br.Position.X, 0.1)
                                        For Each s In Lines1
                                            s.TransformBy(vecDich)
                                        Next
                                        ck0.FitBelowCaukien(cks, vecDich)
                                        ck0.BlockReference.SetPros({"Height", ck0.BlockReference.DoubleProperty("Height", 0) + deltaHeight})
                                    Else
                                        Princ("Not found ck at " & br.Position.ToString & "/caukiens=" & cks.Count, "")
                                    End If

                                    ' The new block is moved last so the filters above still use
                                    ' its original position.
                                    ent.TransformBy(vecDich)
                                End If
                                ' The old reference is erased only after a replacement was
                                ' inserted, whether or not the height changed.
                                br.Erase(True)
                            Else

                            End If
                        End If
                    End If
                    tr.Commit()
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Removes a steel bar. For a curve, it erases every note whose stored handle matches and
        ''' then the curve itself. For a block, it closes the gap by treating the new height as 0.
        ''' </summary>
        Sub bDeleteThep_Click(ByVal ObjectId As ObjectId)
            If ObjectId = ObjectId.Null Or ObjectId.IsErased Then Exit Sub
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            Dim cv As Curve = Nothing
            Dim br As BlockReference = Nothing
            Using doc.LockDocument
                Dim ed = doc.Editor

                Dim tes = ed.SelectAll(New SelectionFilter({New TypedValue(DxfCode.XDataStart), New TypedValue(DxfCode.ExtendedDataRegAppName, "MIVELIA.TTH.NOTE")}))
                Dim adb = doc.Database
                Using tr = adb.TransactionManager.StartTransaction
                    Dim En = TryCast(tr.GetObject(ObjectId, OpenMode.ForWrite), Entity)
                    cv = TryCast(En, Curve)
                    br = TryCast(En, BlockReference)
                    If cv IsNot Nothing Then
                        If tes.Status = PromptStatus.OK Then

                            For Each es In tes.Value
                                Dim ent = TryCast(tr.GetObject(es.ObjectId, OpenMode.ForWrite), Entity)
                                Dim rb = ent.GetXDataForApplication("MIVELIA.TTH.NOTE")

                                If rb IsNot Nothing Then
                                    Dim val = rb.AsArray
                                    If val.Length > 2 Then
                                        Dim CAD_ID As String = val(1).Value.ToString
                                        Dim hands As String = val(2).Value.ToString
                                        If En.Handle.ToString = hands Then
                                            ent.Erase(True)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        En.Erase(True)
                        ' The parameter is ByVal, so clearing it changes only the local copy and
                        ' not the caller's id.
                        ObjectId = ObjectId.Null
                    ElseIf br IsNot Nothing Then

                        Dim modspace = TryCast(tr.GetObject(adb.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        Dim loca As Point3d = br.Position
                        Dim cks = GetCaukiens(loca, tr)
                        Dim ck As New DBObjectCollection
                        Dim currentHeight = Defs.GetHeight(br, "")
                        Dim currentBlockname = br.RealName
                        Dim newHeight = 0.0
                        ' With newHeight 0, deltaHeight is minus the block height. A height of 300
                        ' gives a displacement of (0,300,0), lifting the items below by 300 and
                        ' reducing the component's Height by 300. A block whose height is within
                        ' 0.1 of zero is erased without moving anything.
                        If Not Eq(newHeight, currentHeight, 0.1) Then
                            Dim deltaHeight = newHeight - currentHeight

                            Dim ck0 = cks.FirstOrDefault(Function(x)
                                                             Return Inside(loca.X, x.Extents3d.MinPoint.X, x.Extents3d.MaxPoint.X) _
                                                                 AndAlso Inside(loca.Y, x.Extents3d.MinPoint.Y - 1, x.Extents3d.MaxPoint.Y - 1)
                                                         End Function)
                            Dim vecDich = Matrix3d.Displacement(New Vector3d(0, -deltaHeight, 0))
                            If ck0 IsNot Nothing Then
                                ' The first line at the bar's level is erased and excluded at 201,
                                ' so it is neither moved nor left behind.
                                Dim lnThep = ck0.Lines.FirstOrDefault(Function(x) Eq(x.StartPoint.Y, br.Position.Y, 0.1))
                                If lnThep IsNot Nothing Then lnThep.Erase(True)
                                Dim theps = From s In ck0.Theps Where s.Position.Y < br.Position.Y - 1 AndAlso Eq(s.Position.X, br.Position.X, 0.1)
                                For Each p In theps
                                    p.TransformBy(vecDich)
                                Next
                                ' When lnThep is Nothing, the last condition holds for every line.
                                Dim Lines1 = From s In ck0.Lines Where s.StartPoint.Y < br.Position.Y + 1 AndAlso Eq(s.StartPoint.X, br.Position.X, 0.1) AndAlso s IsNot lnThep
                                For Each s In Lines1
                                    s.TransformBy(vecDich)
                                Next
                                ck0.FitBelowCaukien(cks, vecDich)
                                ck0.BlockReference.SetPros({"Height", ck0.BlockReference.DoubleProperty("Height", 0) + deltaHeight})
                            Else
                                Princ("Not found ck at " & br.Position.ToString & "/caukiens=" & cks.Count.ToString, "")
                            End If
                        End If
                        ' The block is erased even when no enclosing component was found.
                        br.Erase(True)
                        ObjectId = ObjectId.Null
                    End If
                    tr.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Tao thep tu 1 doan duong thang
        ''' </summary>
        Sub Tao_Thep_Tu_Polyline(Optional ByVal taothepwpf As TaoThepWPF = Nothing)
            ' Identifies the template shape of one picked LINE or POLYLINE-type entity: its length
            ' becomes DAI, its vertices are normalised, and it is compared against
            ' Defs.BlockTHVector to choose a block name.
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim de As Editor = doc.Editor
            Dim pso As New PromptSelectionOptions
            pso.SingleOnly = True
            Dim pConic As PromptSelectionResult = de.GetSelection(pso, New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "*LINE")}))
            If pConic.Status <> PromptStatus.OK Then Exit Sub
            Dim st As New SteelInfor
            Dim cTenThep As String = ""
            Using doc.LockDocument
                Dim db As Database = doc.Database
                Using tr As Transaction = db.TransactionManager.StartTransaction
                    Dim cs As Point3dCollection
                    Dim coll As New DBObjectCollection
                    ' A clone is measured and may be reversed, so the drawing entity itself is not
                    ' changed; the clone is disposed once its coordinates are read.
                    Dim cvThep = TryCast(tr.GetObject(pConic.Value(0).ObjectId, OpenMode.ForWrite).Clone, Curve)
                    If cvThep Is Nothing Then Exit Sub
                    st.DAI = DoubleExtensions.ToString(Curves.Length(cvThep), 3)
                    st.DAI = SteelInfor.Hieu_Chinh_Chieu_Daitk(st.DAI.ToDouble(0), st.DK.ToDouble(0)).ToString

                    ' Orientation is normalised: start (10,0) and end (0,5) has its end left of
                    ' its start, so the clone is reversed.
                    If cvThep.EndPoint.X < cvThep.StartPoint.X _
                        OrElse cvThep.EndPoint.Y < cvThep.StartPoint.Y Then cvThep.ReverseCurve()
                    ' Vertices closer than 10% of the length are merged; a 2000-unit bar uses a
                    ' tolerance of 200.
                    cs = Coords.RemoveDuplicate(Coords.Coordinates(cvThep), 0.1 * Curves.Length(cvThep))
                    cvThep.Dispose()
                    If cs.Count = 2 Then
                        ' A two-point bar is straight and takes the first template that has two
                        ' points.
                        If Defs.BlockTHVector.Any(Function(x) x.Value.Count = 2) Then
                            cTenThep = Defs.BlockTHVector.FirstOrDefault(Function(x) x.Value.Count = 2).Key
                        End If
                    Else
                        ' Otherwise, each template with the same point count is tested. delta is
                        ' the rotation between the first segments, and every later segment angle
                        ' must equal the template's angle plus delta within 0.1 rad, allowing ±2π
                        ' wrap. For example, a picked first segment at π/2 against a template at 0
                        ' gives delta π/2, so a template second segment at π/2 needs a picked one
                        ' near π.
                        Dim cols = Defs.BlockTHVector.Where(Function(x) x.Value.Count = cs.Count)
                        Dim vthep = cs(0).GetVectorTo(cs(1))
                        For Each col In cols
                            Dim vt = col.Value(0).GetVectorTo(col.Value(1))
                            Dim delta = vthep.AngleOnPlane(New Plane) - vt.AngleOnPlane(New Plane)
                            Dim flag1 = True
                            For i = 1 To col.Value.Count - 1 - 1
                                Dim v0 = cs(i).GetVectorTo(cs(i + 1))
                                Dim v01 = col.Value(i).GetVectorTo(col.Value(i + 1))
                                If Not (Eq(v0.AngleOnPlane(New Plane), delta + v01.AngleOnPlane(New Plane), 0.1) OrElse
                                    Eq(v0.AngleOnPlane(New Plane), delta + v01.AngleOnPlane(New Plane) - 2 * Math.PI, 0.1) OrElse
                                    Eq(v0.AngleOnPlane(New Plane), delta + v01.AngleOnPlane(New Plane) + 2 * Math.PI, 0.1)) Then
                                    flag1 = False
                                End If

                            Next
                            If flag1 Then
                                ' The first template whose segments all match wins.
                                cTenThep = col.Key : Exit For
                            End If
                        Next
                    End If
                    tr.Commit()
                End Using
                ' If no template matched, the user picks a type. OK reads the stored choice with
                ' underscores turned into dots, and cancel falls back to "TH.99".
                If cTenThep = "" Then '(chua ton tai thep)?
                    Dim fr As New ChonLoaiThepFrm
                    Dim d = fr.ShowDialog
                    If d = System.Windows.Forms.DialogResult.OK Then
                        cTenThep = GetSetting("ObveRia\IXSATOR\TaoThep", "TTH", "Selected", "").Replace("_", ".")
                    Else
                        cTenThep = "TH.99"
                    End If
                End If
                If cTenThep <> "" Then
                    st.Block = cTenThep
                    ' Key reverses that conversion, turning the dots of the block name back into
                    ' underscores.
                    st.Key = cTenThep.Replace(".", "_")
                    Princ("Found block=" & cTenThep & " st.Key=" & st.Key, "")
                    ' The form gets the steel data and the picked curve's id, so a later save can
                    ' target that curve.
                    If taothepwpf IsNot Nothing Then
                        taothepwpf.ReadSteel(st)
                        taothepwpf.ObjectId = pConic.Value(0).ObjectId
                    End If
                End If
            End Using

        End Sub
        ''' <summary>
        ''' GhiChu ChiTiet thep
        ''' </summary>
        Sub TaoGhiChu()
            ' Draws notes for each selected curve that carries steel data, processed in ascending
            ' order of bounding-box centre Y. Each note is a circle holding the bar mark and, at
            ' the midpoint, a text with quantity and diameter, all tagged with xdata that link
            ' them to the curve.
            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim de As Editor = doc.Editor
            Dim pConic As PromptSelectionResult = de.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "*LINE")}))
            If pConic.Status <> PromptStatus.OK Then Exit Sub
            Dim cvThep As Curve = Nothing
            Using Curs.Document.LockDocument

                Using tr As Transaction = Curs.StartTransaction(doc.Database)
                    Dim modspace = TryCast(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim qthep = New List(Of Curve)
                    For Each it In pConic.Value
                        cvThep = TryCast(tr.GetObject(it.ObjectId, OpenMode.ForRead), Curve)
                        If cvThep IsNot Nothing Then
                            qthep.Add(cvThep)
                        End If
                    Next

                    qthep = (From s As Curve In qthep Order By Coords.Center(s.Bounds.Value).Y).ToList
                    For Each cvThep In qthep
                        ' Curves of length 5 or less are skipped; this also keeps the point at
                        ' midpoint + 1 on the curve.
                        If Curves.Length(cvThep) > 5 Then
                            Dim st = SteelInfor.ReadFrom(cvThep)
                            If st.SH = "" AndAlso st.DK = "" AndAlso st.SL1 = "" AndAlso st.DAI = "" Then Continue For
                            Dim p0 = cvThep.GetPointAtDist(0.5 * Curves.Length(cvThep))
                            Dim p01 = p0
                            Dim p1 = cvThep.GetPointAtDist(0.5 * Curves.Length(cvThep) + 1)
                            ' The two points are ordered left to right, or bottom to top for
                            ' vertical bars, so v1's angle keeps the text readable.
                            If p01.X > p1.X Or (Eq(p01.X, p1.X, 0.1) And p01.Y > p1.Y) Then p01 = p1 : p1 = p0
                            Dim v1 = p01.GetVectorTo(p1).GetNormal
                            ' v2 is v1 turned 90° clockwise: for v1 = (1,0), v2 = (0,-1), so the
                            ' circle sits below a horizontal bar.
                            Dim v2 = v1.RotateBy(-Math.PI / 2, Vector3d.ZAxis)
                            ' The registry value sets both the circle radius and the text height;
                            ' if it is absent, CDbl(Nothing) yields 0.
                            Dim unit = CDbl(My.Computer.Registry.GetValue(REGEDIT_MD, "chu_shop_thep", Nothing))
                            Dim cir As New Circle(p0 + v2 * unit, Vector3d.ZAxis, unit)
                            cir.SetLayer("LA.DIM")
                            cir.AddXdata("MIVELIA.TTH.NOTE", "CC", cvThep.ObjectId)
                            cir.ToDatabase(tr, modspace)

                            Dim thethep As New DBText

                            thethep.Height = unit
                            thethep.TextString = st.SH
                            thethep.SetTextStyle("S.STEXT")
                            thethep.SetLayer("LA.TEXT")
                            thethep.VerticalMode = TextVerticalMode.TextVerticalMid
                            thethep.HorizontalMode = TextHorizontalMode.TextCenter
                            thethep.Position = cir.Center
                            thethep.AlignmentPoint = cir.Center
                            thethep.Rotation = v1.AngleOnPlane(New Plane)
                            thethep.WidthFactor = 0.7
                            thethep.AddXdata("MIVELIA.TTH.NOTE", "SH", cvThep.ObjectId)
                            thethep.ToDatabase(tr, modspace)
                            ' The clone keeps height, style, layer, rotation and width factor;
                            ' only its alignment and text change, so it sits bottom-aligned on the
                            ' bar's midpoint.
                            thethep = TryCast(thethep.Clone, DBText)
                            thethep.HorizontalMode = TextHorizontalMode.TextCenter
                            thethep.VerticalMode = TextVerticalMode.TextBottom
                            thethep.TextString = st.SL1 & "%%c" & st.DK
                            thethep.AlignmentPoint = p0
                            thethep.AddXdata("MIVELIA.TTH.NOTE", "SL1DK", cvThep.ObjectId)
                            thethep.ToDatabase(tr, modspace)
                        End If
                    Next
                    tr.Commit()
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Casts a vertical line through the curve's bounding-box centre and returns the lowest
        ''' intersection with the curve, or the point at half the curve's length when there is none.
        ''' </summary>
        Function GetBellowPoint(ByVal cv As Curve) As Point3d
            Dim p0 = Coords.Center(cv.Bounds.Value)
            Dim ln As New Line(Coords.Move(p0, 0, 10000000000, 0), Coords.Move(p0, 0, -10000000000, 0))
            Dim ls = Curves.ToList(Curves.IntersectWith(ln, cv, Autodesk.AutoCAD.DatabaseServices.Intersect.OnBothOperands))
            ln.Dispose()
            Dim rs As Point3d
            If ls.Count <= 0 Then
                rs = cv.GetPointAtDist(0.5 * Curves.Length(cv))
            Else
                ' Ordering by -Y puts the highest point first, so LastOrDefault yields the lowest
                ' one.
                rs = (From s As Point3d In ls Order By -s.Y).LastOrDefault
            End If
            Return rs
        End Function
    End Module
End Namespace

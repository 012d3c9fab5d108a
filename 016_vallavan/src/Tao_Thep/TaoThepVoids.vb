' Handles rebar entities in an AutoCAD drawing. It unpacks a template drawing beside the assembly,
' writes edited steel data back onto a curve or block, deletes steel together with its linked
' notes, matches a picked polyline against template shapes to choose a steel block, and rebuilds
' notes for selected curves. Curves are linked to their notes through "MIVELIA.TTH.NOTE" extended
' data whose third value holds the curve's handle, so the save and delete routines find notes by
' matching that handle. Block steel sits inside a member, and the steel, lines and lower members
' below it shift vertically when a block's height changes or the block is removed. The routines
' that change the drawing lock a document and make all their changes in one transaction committed
' at its end.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Shop_Thep_Dam

Namespace Tao_Thep
    Module TaoThepVoids
        ''' <summary>
        ''' Returns the folder of the running assembly, so data files are resolved beside the
        ''' plug-in and not against the current working directory.
        ''' </summary>
        Function GetPath() As String
            'Get path from Assembly
            Dim aPath As String = Reflection.Assembly.GetExecutingAssembly().Location
            Return System.IO.Path.GetDirectoryName(aPath)
        End Function
        Sub InitBLocks()
            ' The template drawing is extracted from the embedded resource on first use. A failed
            ' write is only reported, and the existence check below then ends in the message box
            ' instead of the load.
            Dim ThuVien = GetPath() & "\Data\TempThep.dwg"
            ' The library is written only when the file is absent, and is loaded whenever it
            ' exists.
            If Not System.IO.File.Exists(ThuVien) Then
                Try
                    System.IO.File.WriteAllBytes(ThuVien, My.Resources.ThuVien)
                Catch ex As System.Exception
                    Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                    Dim ed As Autodesk.AutoCAD.EditorInput.Editor = doc.Editor
                    ed.WriteMessage(vbLf & ("Error: " & ex.Message))
                End Try
            End If
            If System.IO.File.Exists(ThuVien) Then
                Try
                    ' InitialDWG is called as an extension on the path string. Only AutoCAD
                    ' runtime exceptions are caught here; other exception types propagate to the
                    ' caller.
                    ThuVien.InitialDWG(True, True, True)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception
                    Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
                    Dim ed As Autodesk.AutoCAD.EditorInput.Editor = doc.Editor
                    ed.WriteMessage(vbLf & ("Error: " & ex.Message))
                End Try
            Else
                System.Windows.MessageBox.Show("Thư viện không tồn tại. Vui lòng kiểm tra lại!")
            End If
        End Sub
        ''' <summary>
        ''' Writes CurrentSteel back onto the entity ObjectId. A curve keeps its geometry and has
        ''' its layer, colour and linked text or dimension notes refreshed. A reference of the same
        ''' steel block is updated in place, while any other block reference is replaced by a new
        ''' reference of CurrentSteel.Block, shifting the surrounding member content when the
        ''' replacement is taller or shorter.
        ''' </summary>
        Public Sub SaveSteel_Click(ByVal CurrentSteel As SteelInfor, ByVal ObjectId As ObjectId)
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Using docLock = doc.LockDocument
                If ObjectId.Database <> Curs.Database Then molFunc2.Return_App_Path2()
                Dim ed = doc.Editor
                ' The -3 / 1001 filter selects every entity carrying extended data of that
                ' application, and this pool is searched for the notes of this curve. It is taken
                ' before the transaction opens; when nothing matches, Status is not OK and the
                ' curve branch skips note updates.
                Dim psr = ed.SelectAll(New SelectionFilter(New TypedValue() {New TypedValue(-3), New TypedValue(1001, "MIVELIA.TTH.NOTE")}))
                Dim db = doc.Database
                Using tr = db.TransactionManager.StartTransaction
                    '----------------------
                    Dim br = TryCast(tr.GetObject(ObjectId, OpenMode.ForWrite), Entity)
                    Dim cv = TryCast(br, Curve)
                    Dim hdk = TryCast(br, BlockReference)
                    If cv IsNot Nothing Then
                        Tbls.SetLayer(cv, mdl_setup_sxcad.LA_TC)
                        ' Colour index 256 is ByLayer, so the curve takes the colour of the LA_TC
                        ' layer set just above.
                        cv.ColorIndex = 256
                        CurrentSteel.SaveTo(br)
                        If psr.Status = PromptStatus.OK Then
                            For Each it7 In psr.Value
                                Dim br2 = TryCast(tr.GetObject(it7.ObjectId, OpenMode.ForWrite), Entity)
                                Dim rsb = br2.GetXDataForApplication("MIVELIA.TTH.NOTE")
                                Dim txt = TryCast(br2, DBText)
                                Dim dim2 = TryCast(br2, Dimension)
                                ' Only DBText and Dimension notes are rewritten. Their xdata holds
                                ' the application name at index 0, a format key at index 1 and the
                                ' owning curve's handle string at index 2, so a buffer with fewer
                                ' than three values cannot name a curve.
                                If rsb IsNot Nothing AndAlso (txt IsNot Nothing OrElse dim2 IsNot Nothing) Then
                                    Dim vl = rsb.AsArray
                                    If vl.Length > 2 Then
                                        Dim ten1 = vl(1).Value.ToString
                                        Dim ten2 = vl(2).Value.ToString
                                        If br.Handle.ToString = ten2 Then
                                            Dim value3 = ""
                                            ' The format key chooses the note text, and %%c is the
                                            ' AutoCAD control code drawn as the diameter sign. For
                                            ' example SL1="2", DK="16", A="200", DAI="3500" gives
                                            ' "2%%c16a200-L=3500" under SL1DK and "2%%c16" under
                                            ' 1SL1DK; with SH="5" it gives "T5-2%%c16-L=3500"
                                            ' under SLTextFa. An unknown key leaves value3 empty.
                                            If ten1 = "SH" Then
                                                value3 = CurrentSteel.SH
                                            ElseIf ten1 = "SL1DK" Then
                                                value3 = CurrentSteel.SL1 + "%%c" + CurrentSteel.DK + If(String.IsNullOrEmpty(CurrentSteel.A), "", "a" + CurrentSteel.A) + "-L=" + CurrentSteel.DAI.ToString
                                            ElseIf ten1 = "1SL1DK" Then
                                                value3 = CurrentSteel.SL1 + "%%c" + CurrentSteel.DK
                                            ElseIf ten1 = "SLTextFa" Then
                                                value3 = "T" + CurrentSteel.SH + "-" + CurrentSteel.SL1 + "%%c" + CurrentSteel.DK + "-L=" + CurrentSteel.DAI.ToString
                                                ' Only the SLTextFa key touches dimensions. The text
                                                ' override replaces the measured value, Dimtad 1
                                                ' places the text above the dimension line, and
                                                ' RecomputeDimensionBlock rebuilds the dimension's
                                                ' graphics with the new text.
                                                If dim2 IsNot Nothing Then
                                                    dim2.DimensionText = value3
                                                    dim2.Dimtad = 1
                                                    dim2.RecomputeDimensionBlock(True)
                                                End If
                                            End If
                                            ' Text notes take the value for any recognised key. An
                                            ' empty value3 keeps the existing text instead of
                                            ' blanking it.
                                            If Not String.IsNullOrEmpty(value3) AndAlso txt IsNot Nothing Then txt.TextString = value3
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    ElseIf hdk IsNot Nothing Then
                        Dim bg1 = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        Dim p1 = hdk.Position
                        Dim cks = BlockCauKienExtensions.GetCaukiens(p1, tr)
                        Dim oldck As DBObjectCollection = New DBObjectCollection
                        Dim HeightOld = Defs.GetHeight(hdk, "")
                        Dim Block0 As String = hdk.RealName
                        ' A block already of the target steel block, or whose name passes the Any
                        ' check against "BLOCK.TC", keeps its reference. Only its data and
                        ' attributes change, so this branch applies no height shift.
                        If Block0 = CurrentSteel.Block OrElse Block0.Any("BLOCK.TC") Then
                            'Sua thep trong cau kien
                            CurrentSteel.SaveTo(hdk)
                            For Each idAttref In hdk.AttributeCollection
                                Dim objId = CType(idAttref, ObjectId)
                                Dim attRef = TryCast(tr.GetObject(objId, OpenMode.ForWrite), AttributeReference)
                                ' Each non-constant attribute is filled from the steel property
                                ' named by its tag; a property that returns Nothing clears the
                                ' attribute text.
                                If Not attRef.IsConstant Then
                                    Dim v As String = attRef.Tag
                                    Dim v2 = CurrentSteel.GetProperty(v)
                                    attRef.TextString = If(v2 Is Nothing, "", v2.ToString)
                                End If
                            Next
                        Else
                            'Thep dam bien thanh thep block top
                            Dim BlockId = Tbls.Search(db, CurrentSteel.Block, Tbls.TBType.Block)
                            ' When the block definition is missing from the drawing,
                            ' Khoi_Tao_sxcad is run once and the search repeated. If it is still
                            ' missing, the old reference is kept untouched.
                            If BlockId = ObjectId.Null Then
                                mdl_setup_sxcad.Khoi_Tao_sxcad()
                                BlockId = Tbls.Search(db, CurrentSteel.Block, Tbls.TBType.Block)
                            End If
                            If BlockId <> ObjectId.Null Then
                                ' The replacement goes into the current space at the old
                                ' reference's insertion point, on layer LA_DUT. Its attribute
                                ' references are created and then filled from CurrentSteel in the
                                ' same way as in-place edits.
                                Dim br2 = New BlockReference(hdk.Position, BlockId)
                                br2.ToDatabase(tr, bg1)
                                Tbls.SetLayer(br2, mdl_setup_sxcad.LA_DUT)
                                CurrentSteel.SaveTo(br2)
                                Dim LsAttr2 = br2.Initial(tr, Nothing)
                                Dim HeightNew = Defs.GetHeight(br2, CurrentSteel.Block)
                                For Each brt In LsAttr2
                                    Dim v As String = brt.Tag
                                    Dim v2 = CurrentSteel.GetProperty(v)
                                    brt.TextString = If(v2 Is Nothing, "", v2.ToString)
                                Next
                                ' A height change of more than 0.1 pushes everything below this
                                ' steel inside its member. Example: old height 50 and new height
                                ' 80 give diffHeight 30 and a displacement of (0, -30, 0), so
                                ' lower steel, lines and members move 30 down and the member
                                ' Height grows by 30. A shorter block moves them up instead.
                                If Not Maths.Eq(HeightNew, HeightOld, 0.1) Then
                                    Dim diffHeight = HeightNew - HeightOld
                                    ' The owning member is the first whose extents contain the
                                    ' insertion point in X and, per Maths.Inside, in a Y range
                                    ' lowered by 1 unit.
                                    Dim ck0 = cks.FirstOrDefault(Function(x) Maths.Inside(p1.X, x.Extents3d.MinPoint.X, x.Extents3d.MaxPoint.X) _
                                                                     AndAlso Maths.Inside(p1.Y, x.Extents3d.MinPoint.Y - 1, x.Extents3d.MaxPoint.Y - 1))
                                    Dim MatrixDifH = Matrix3d.Displacement(New Vector3d(0, -diffHeight, 0))
                                    If ck0 IsNot Nothing Then
                                        ' cvS only feeds the count printed in the diagnostic
                                        ' below.
                                        Dim cvS = ck0.Lines.Where(Function(x) Maths.Eq(x.StartPoint.Y, hdk.Position.Y, 0.1))
                                        EDs.Princ("bSaveSteel_Click br.Position=" + hdk.Position.ToString + " " & cvS.Count, "")
                                        ' Only steel blocks more than 1 unit below the new
                                        ' reference and within 0.1 of its X move, which is the
                                        ' stack under this steel. Lines starting below a level 1
                                        ' unit above the old position, at the same X, move with
                                        ' them.
                                        Dim brs = ck0.Theps.Where(Function(x) x.Position.Y < br2.Position.Y - 1 _
                                                                                       AndAlso Maths.Eq(x.Position.X, hdk.Position.X, 0.1))
                                        For Each br3 In brs
                                            br3.TransformBy(MatrixDifH)
                                        Next
                                        Dim cvs5 = ck0.Lines.Where(Function(x) x.StartPoint.Y < hdk.Position.Y + 1 _
                                                                       AndAlso Maths.Eq(x.StartPoint.X, hdk.Position.X, 0.1))
                                        For Each cv5 In cvs5
                                            cv5.TransformBy(MatrixDifH)
                                        Next
                                        ' FitBelowCaukien receives the same displacement for the
                                        ' members below ck0. The member's Height property is then
                                        ' raised by diffHeight, with 0 passed as the fallback read
                                        ' value.
                                        ck0.FitBelowCaukien(cks, MatrixDifH)
                                        ck0.BlockReference.SetPros("Height", ck0.BlockReference.DoubleProperty("Height", 0) + diffHeight)
                                    Else
                                        EDs.Princ("Not found ck at " & hdk.Position.ToString & "/caukiens=" & cks.Count, "")
                                    End If
                                    ' The new reference moves by the same displacement whether or
                                    ' not a member was found. The old reference is erased only
                                    ' after a replacement exists.
                                    br2.TransformBy(MatrixDifH)
                                End If
                                hdk.Erase(True)
                            End If
                        End If
                    End If
                    ' The commit also covers ids that are neither curves nor block references, in
                    ' which case nothing was modified.
                    tr.Commit()
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Deletes the steel entity ObjectId. A curve is erased together with every note whose
        ''' xdata names its handle, whatever the note's type. A block reference is erased, and the
        ''' space it took inside its member is closed up.
        ''' </summary>
        Public Sub bDeleteThep_Click(ByVal ObjectId As ObjectId)
            ' Null or already erased ids return before the document is locked.
            If ObjectId = ObjectId.Null Or ObjectId.IsErased Then Return
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim cv As Curve = Nothing
            Dim hdk As BlockReference = Nothing
            Using docLock As DocumentLock = doc.LockDocument
                Dim ed = doc.Editor
                Dim psr = ed.SelectAll(New SelectionFilter(New TypedValue() {New TypedValue(-3), New TypedValue(1001, "MIVELIA.TTH.NOTE")}))
                Dim db = doc.Database
                Using tr = db.TransactionManager.StartTransaction
                    '----------------------
                    Dim br = TryCast(tr.GetObject(ObjectId, OpenMode.ForWrite), Entity)
                    cv = TryCast(br, Curve)
                    hdk = TryCast(br, BlockReference)
                    If cv IsNot Nothing Then
                        If psr.Status = PromptStatus.OK Then
                            For Each it7 In psr.Value
                                Dim br2 = TryCast(tr.GetObject(it7.ObjectId, OpenMode.ForWrite), Entity)
                                Dim rsb = br2.GetXDataForApplication("MIVELIA.TTH.NOTE")
                                If rsb IsNot Nothing Then
                                    Dim vl = rsb.AsArray
                                    If vl.Length > 2 Then
                                        Dim ten1 = vl(1).Value.ToString
                                        Dim ten2 = vl(2).Value.ToString
                                        If br.Handle.ToString = ten2 Then
                                            br2.Erase(True)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                        br.Erase(True)
                        ObjectId = ObjectId.Null
                    ElseIf hdk IsNot Nothing Then
                        Dim bg1 = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                        Dim p1 = hdk.Position
                        Dim cks = BlockCauKienExtensions.GetCaukiens(p1, tr)
                        Dim oldck As DBObjectCollection = New DBObjectCollection
                        Dim HeightOld = Defs.GetHeight(hdk, "")
                        Dim Block0 As String = hdk.RealName
                        ' Removal is treated as a change to height zero, so diffHeight is
                        ' -HeightOld and the displacement points up. Example: HeightOld 60 gives
                        ' (0, 60, 0), moving the steel, lines and members below up by 60 and
                        ' lowering the member Height by 60. A height within 0.1 of zero skips all
                        ' shifting.
                        Dim HeightNew As Double = 0.0
                        If Not Maths.Eq(HeightNew, HeightOld, 0.1) Then
                            Dim diffHeight = HeightNew - HeightOld
                            Dim ck0 = cks.FirstOrDefault(Function(x) Maths.Inside(p1.X, x.Extents3d.MinPoint.X, x.Extents3d.MaxPoint.X) _
                                                             AndAlso Maths.Inside(p1.Y, x.Extents3d.MinPoint.Y - 1, x.Extents3d.MaxPoint.Y - 1))
                            Dim MatrixDifH = Matrix3d.Displacement(New Vector3d(0, -diffHeight, 0))
                            If ck0 IsNot Nothing Then
                                ' The first member line starting at the block's Y, within 0.1, is
                                ' erased. It is then kept out of the set of lines moved below, so
                                ' the erased entity is not transformed.
                                Dim cv2 = ck0.Lines.FirstOrDefault(Function(x) Maths.Eq(x.StartPoint.Y, hdk.Position.Y, 0.1))
                                If cv2 IsNot Nothing Then
                                    cv2.Erase(True)
                                End If
                                Dim brs = ck0.Theps.Where(Function(x) x.Position.Y < hdk.Position.Y - 1 _
                                                                           AndAlso Maths.Eq(x.Position.X, hdk.Position.X, 0.1))
                                For Each br3 In brs
                                    br3.TransformBy(MatrixDifH)
                                Next
                                Dim cvs5 = ck0.Lines.Where(Function(x) x.StartPoint.Y < hdk.Position.Y + 1 _
                                                               AndAlso Maths.Eq(x.StartPoint.X, hdk.Position.X, 0.1) _
                                                               AndAlso x IsNot cv2)
                                For Each cv5 In cvs5
                                    cv5.TransformBy(MatrixDifH)
                                Next
                                ck0.FitBelowCaukien(cks, MatrixDifH)
                                ck0.BlockReference.SetPros("Height", ck0.BlockReference.DoubleProperty("Height", 0) + diffHeight)
                            Else
                                EDs.Princ("Not found ck at " & hdk.Position.ToString & "/caukiens=" & cks.Count.ToString, "")
                            End If
                        End If
                        ' The block is erased even when no member was found; in that case only a
                        ' diagnostic is printed.
                        hdk.Erase(True)
                        ObjectId = ObjectId.Null
                    End If
                    tr.Commit()
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Picks one line-type entity and matches its shape against the template point lists in
        ''' Defs.BlockTHVector to choose a steel block. When no template fits, the user chooses a
        ''' type. The resulting SteelInfor, with the length in DAI plus Block and Key, is handed to
        ''' the optional WPF form together with the picked id.
        ''' </summary>
        Sub Tao_Thep_Tu_Polyline(Optional ByVal taothepwpf As TaoThepWPF = Nothing)
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor
            Dim pso As New PromptSelectionOptions()
            pso.SingleOnly = True
            ' DxfCode.Start with "*LINE" is a wildcard on the entity type name, so lines,
            ' polylines and other types ending in LINE qualify. SingleOnly ends the prompt after
            ' one pick.
            Dim psr As PromptSelectionResult = ed.GetSelection(pso, New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "*LINE")}))
            If psr.Status <> PromptStatus.OK Then Return
            Dim st As New SteelInfor
            Dim FoundBlock = ""
            Using docLock = doc.LockDocument
                Dim db = doc.Database
                Using tr = db.TransactionManager.StartTransaction
                    Dim cvcs As DBObjectCollection = New DBObjectCollection
                    ' A clone is analysed, so reversing and disposing it leave the drawing entity
                    ' unchanged. A non-curve returns with the transaction left uncommitted.
                    Dim br = tr.GetObject(psr.Value(0).ObjectId, OpenMode.ForWrite).Clone
                    Dim cv = TryCast(br, Curve)
                    If cv Is Nothing Then Return
                    st.DAI = DoubleExtensions.ToString(cv.Length, 3)
                    ' Direction is normalised before matching: a curve whose end lies left of or
                    ' below its start is reversed. Example: a line from (100,0) to (0,0) becomes
                    ' (0,0) to (100,0), and one from (0,10) to (10,0) is reversed too because its
                    ' end Y is lower.
                    If cv.EndPoint.X < cv.StartPoint.X OrElse cv.EndPoint.Y < cv.StartPoint.Y Then
                        cv.ReverseCurve()
                    End If
                    ' Vertices are reduced with a tolerance of a tenth of the length, e.g. 300
                    ' units for a 3000-unit bar, before they are counted.
                    Dim pts = cv.Coordinates.RemoveDuplicate(0.1 * cv.Length)
                    cv.Dispose()
                    ' A two-point bar takes the first template with two points. Any other bar must
                    ' match a template with the same point count.
                    If pts.Count = 2 Then
                        If Defs.BlockTHVector.Any(Function(x) x.Value.Count = 2) Then FoundBlock = Defs.BlockTHVector.FirstOrDefault(Function(x) x.Value.Count = 2).Key
                    Else
                        Dim vectors = Defs.BlockTHVector.Where(Function(x) x.Value.Count = pts.Count)
                        Dim vp0 = pts(0).GetVectorTo(pts(1))
                        For Each va In vectors
                            Dim vt0 = va.Value(0).GetVectorTo(va.Value(1))
                            ' a0 is the rotation from the template's first segment to the picked
                            ' one, measured in the XY plane. Each later segment must equal the
                            ' template angle plus a0 within 0.1 rad, allowing a ±2π wrap; lengths
                            ' are not compared. Example: template segments at 90° and 0° with
                            ' picked segments at 180° and 90° give a0 = 90°, and 0° + 90° matches.
                            Dim a0 = vp0.AngleOnPlane(New Plane) - vt0.AngleOnPlane(New Plane)
                            Dim fit = True
                            ' i covers every segment after the first: n points give n-1 segments,
                            ' indexed 0 to n-2.
                            For i = 1 To va.Value.Count - 1 - 1
                                Dim vp1 = pts(i).GetVectorTo(pts(i + 1))
                                Dim vt1 = va.Value(i).GetVectorTo(va.Value(i + 1))
                                If Not Maths.Eq(vp1.AngleOnPlane(New Plane), a0 + vt1.AngleOnPlane(New Plane), 0.1) _
                                AndAlso Not Maths.Eq(vp1.AngleOnPlane(New Plane), a0 + vt1.AngleOnPlane(New Plane) - 2 * Math.PI, 0.1) _
                                AndAlso Not Maths.Eq(vp1.AngleOnPlane(New Plane), a0 + vt1.AngleOnPlane(New Plane) + 2 * Math.PI, 0.1) Then
                                    fit = False
                                End If
                            Next
                            ' The first template that fits wins, so the dictionary order decides
                            ' between templates with the same shape.
                            If fit = True Then
                                FoundBlock = va.Key
                                Exit For
                            End If
                        Next
                    End If
                    tr.Commit()
                End Using
                ' With no match, the type dialog is shown. A result of 1 reads the saved choice
                ' and turns its underscores into dots, so a stored "TH_05" becomes block "TH.05";
                ' any other result uses TH.99.
                If FoundBlock = "" Then
                    Dim frm = New ChonLoaiThepFrm
                    Dim rslf As Integer = frm.ShowDialog()
                    If rslf = 1 Then
                        FoundBlock = GetSetting("ByDemands\IXSATOR\TaoThep", "TTH", "Selected").Replace("_", ".")
                    Else
                        FoundBlock = "TH.99"
                    End If
                End If
                ' An empty saved choice leaves FoundBlock empty, and nothing is passed on. Key is
                ' the block name with its dots turned back into underscores.
                If FoundBlock <> "" Then
                    st.Block = FoundBlock
                    st.Key = FoundBlock.Replace(".", "_")
                    EDs.Princ("Found block=" + FoundBlock + " st.Key=" + st.Key, "")
                    If taothepwpf IsNot Nothing Then
                        taothepwpf.ReadSteel1(st)
                        ' The form receives the id of the picked drawing entity, not of the
                        ' disposed clone.
                        taothepwpf.ObjectId = psr.Value(0).ObjectId
                    End If
                End If
            End Using
        End Sub
        ''' <summary>
        ''' Rebuilds the notes of each selected curve. Curves are opened even on locked layers and
        ''' sorted by the Y of their bounds centre, from bottom to top. For each curve longer than 5
        ''' units that carries any of SH, DK, SL1 or DAI, its existing notes are removed and new
        ''' ones are created.
        ''' </summary>
        Sub TaoGhiChu()
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor
            Dim psr As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "*LINE")}))
            If psr.Status <> PromptStatus.OK Then Return
            Dim cv As Curve = Nothing
            Using LockDoc = Curs.Document.LockDocument
                ' The note pool holds circles, texts and dimensions on the dimension, text or
                ' other layers that carry the note application's xdata, with arguments paired as
                ' DXF codes 0, 8, -3 and 1001. It is gathered once and passed to XoaGhiChu for
                ' every curve.
                Dim objIds = EDs.SelectAll(Curs.Editor, 0, "Circle,TEXT,DIM*", 8, mdl_setup_sxcad.LA_DIM() + "," + mdl_setup_sxcad.LA_TEXT() + "," + mdl_setup_sxcad.LA_KHAC(), -3, 1001, "MIVELIA.TTH.NOTE")
                Using tr = Curs.StartTransaction(doc.Database)
                    Dim btr As BlockTableRecord = TryCast(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim cvs As List(Of Curve) = New List(Of Curve)
                    For Each vl0 In psr.Value
                        cv = TryCast(tr.GetObject(vl0.ObjectId, OpenMode.ForWrite, False, True), Curve)
                        If cv IsNot Nothing Then
                            cvs.Add(cv)
                        End If
                    Next
                    cvs = cvs.OrderBy(Function(x) x.Bounds.Value.Center.Y).ToList
                    For Each cv In cvs
                        If cv.Length > 5 Then
                            Dim st As Mat_Bang_Dam.SteelInfor = Mat_Bang_Dam.SteelInfor.ReadFrom(cv)
                            ' A curve whose four fields are all empty has no steel data and is
                            ' skipped, as is any curve of 5 units or less.
                            If st.SH = "" AndAlso st.DK = "" AndAlso st.SL1 = "" AndAlso st.DAI = "" Then
                            Else
                                SteelItemExts.XoaGhiChu(cv.ObjectId, tr, btr, objIds)
                                SteelItemExts.TaoGhiChu(st, cv.ConvertToList, tr, btr, True, Nothing, False, -1)
                            End If
                        End If
                    Next
                    tr.Commit()
                End Using
            End Using
        End Sub
        ''' <summary>
        ''' Follows the same flow as TaoGhiChu and differs only in calling TaoGhiChu_DUOI to build
        ''' the notes.
        ''' </summary>
        Sub TaoGhiChu_DUOI()
            Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim ed = doc.Editor
            Dim psr As PromptSelectionResult = ed.GetSelection(New SelectionFilter(New TypedValue() {New TypedValue(DxfCode.Start, "*LINE")}))
            If psr.Status <> PromptStatus.OK Then Return
            Dim cv As Curve = Nothing
            Using LockDoc = Curs.Document.LockDocument
                Dim objIds = EDs.SelectAll(Curs.Editor, 0, "Circle,TEXT,DIM*", 8, mdl_setup_sxcad.LA_DIM() + "," + mdl_setup_sxcad.LA_TEXT() + "," + mdl_setup_sxcad.LA_KHAC(), -3, 1001, "MIVELIA.TTH.NOTE")
                Using tr = Curs.StartTransaction(doc.Database)
                    Dim btr As BlockTableRecord = TryCast(tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
                    Dim cvs As List(Of Curve) = New List(Of Curve)
                    For Each vl0 In psr.Value
                        cv = TryCast(tr.GetObject(vl0.ObjectId, OpenMode.ForWrite, False, True), Curve)
                        If cv IsNot Nothing Then
                            cvs.Add(cv)
                        End If
                    Next
                    cvs = cvs.OrderBy(Function(x) x.Bounds.Value.Center.Y).ToList
                    For Each cv In cvs
                        If cv.Length > 5 Then
                            Dim st As Mat_Bang_Dam.SteelInfor = Mat_Bang_Dam.SteelInfor.ReadFrom(cv)
                            If st.SH = "" AndAlso st.DK = "" AndAlso st.SL1 = "" AndAlso st.DAI = "" Then
                            Else
                                SteelItemExts.XoaGhiChu(cv.ObjectId, tr, btr, objIds)
                                SteelItemExts.TaoGhiChu_DUOI(st, cv.ConvertToList, tr, btr, True, Nothing, False, -1)
                            End If
                        End If
                    Next
                    tr.Commit()
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Returns the lowest point where a vertical line through the centre of the curve's
        ''' bounding box meets the curve, or the point at half its length when they do not meet. The
        ''' probe spans 1e10 units above and below the centre, and it is disposed because it never
        ''' enters the database. Ordering by -Y and taking the last item gives the smallest Y, so
        ''' crossings at Y=5 and Y=-3 return the one at -3.
        ''' </summary>
        Function GetBellowPoint(ByVal cv As Curve) As Point3d
            Dim pm = cv.Bounds.Value.Center
            Dim ln = New Line(pm.Move(0, 10000000000.0, 0), pm.Move(0, -10000000000.0, 0))
            Dim pts = TimGiaoCat.IntersectWith(ln, cv, Intersect.OnBothOperands).ToList
            ln.Dispose()
            If pts.Count > 0 Then
                Return pts.OrderBy(Function(x) -x.Y).LastOrDefault
            Else
                Return cv.GetPointAtDist(0.5 * cv.Length)
            End If
        End Function
    End Module
End Namespace

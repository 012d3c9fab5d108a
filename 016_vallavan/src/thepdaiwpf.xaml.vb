' Provides a palette control that gathers stirrup sizes and counts from picks in the drawing, then
' draws the bar and its annotation. The L1/L2 pickers fill the length boxes from picked lines,
' scaled by the cbTiLe factor. The two spacing pickers fill tbL1/tbL2 from picked lines or
' horizontal dimensions and keep those segments in lns1 and lns2. tinhlaisoluongthep then rebuilds
' SoluongDai from tbL1, tbL2, Buoc1 and Buoc2, and BAddSLDai can add counts read from picked text.
' BVeThepDai turns the form into a SteelInfor, lets the user place its curve, writes it to the
' database and passes the stored record to TaoGhiChuThepDai, which adds a leader, circle, labels
' and dimensions tied back to that curve.
Imports System.Windows
Imports System.Windows.Controls
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Shop_Thep_Dam
Imports vallavan.sxBasic

Public Class ThepDaiWPF
    Public SelectedSet As List(Of Global.Autodesk.AutoCAD.DatabaseServices.ObjectId) = New List(Of Global.Autodesk.AutoCAD.DatabaseServices.ObjectId)
    Public YesNo As List(Of String) = New List(Of String)() From {"Yes", "No"}
    ''' <summary>
    ''' Snapshot of the profile keys taken once, when the control is constructed; later changes to
    ''' Defs.LayerProfiles are not reflected here.
    ''' </summary>
    Dim key0 As List(Of String) = Shop_Thep_Dam.Defs.LayerProfiles.Keys.ToList
    Public LayerProfiles As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))()

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        cbLoaiDai.ItemsSource = New List(Of String) From {"Đai vuông", "Đai móc"}
        cbLoaiDai.SelectedIndex = 0

        cbTiLe.ItemsSource = New List(Of String) From {"1", "2", "5", "10", "15", "20", "25"}
        cbTiLe.SelectedIndex = 0

        ' The handler is attached after the initial SelectedIndex = 0, so the first selection does
        ' not run it and the grid keeps its markup layout until the user changes the type. On each
        ' change it first restores row 0 (25) and the grid height (175), then collapses the row to
        ' 0 and the grid to 150 for "Đai móc" or an empty selection.
        AddHandler cbLoaiDai.SelectionChanged, Sub(s As Object, e1 As SelectionChangedEventArgs)

                                                   GrProfileLayers.Height = 175
                                                   GrProfileLayers.RowDefinitions(0).Height = New GridLength(25)
                                                   If cbLoaiDai.SelectedItem Is Nothing OrElse cbLoaiDai.SelectedItem.ToString.Equals("Đai móc") Then
                                                       GrProfileLayers.RowDefinitions(0).Height = New GridLength(0)
                                                       GrProfileLayers.Height = 150
                                                   Else

                                                   End If

                                               End Sub
        ' These controls and "SXCAD.STD" go to PaletteUtils.AssignSaveAndGetSettings. The type
        ' name is read at run time, so a derived control would pass its own name rather than
        ' ThepDaiWPF.
        Dim lst As List(Of UIElement) = New List(Of UIElement)
        lst.Add(KCMEP)
        lst.Add(L1)
        lst.Add(L2)

        lst.Add(cbLoaiDai)
        lst.Add(SH)
        lst.Add(Buoc1)
        lst.Add(Buoc2)
        lst.Add(SoluongDai)
        lst.Add(M)
        lst.Add(cbTiLe)

        PaletteUtils.AssignSaveAndGetSettings(lst, "SXCAD.STD", Me.[GetType]().Name)

    End Sub

    ''' <summary>
    ''' Writes the picked line's raw length to KCMEP with one optional decimal (12.34 becomes
    ''' "12.3"). Unlike L1/L2 no scale factor is applied, because this value is later subtracted
    ''' from drawing-unit widths in BPickBuocL1. A null pick or one shorter than 1 leaves the box
    ''' unchanged.
    ''' </summary>
    Private Sub BPickKCMep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim lnz = Voids.GetLine(Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
        If lnz Is Nothing OrElse lnz.Length < 1 Then
            Exit Sub
        End If
        KCMEP.Text = lnz.Length.ToString("0.#")
    End Sub

    ''' <summary>
    ''' The drawing length is multiplied by the cbTiLe factor and rounded to a whole number; for
    ''' example, 45.6 at scale "20" gives "912". If the scale text does not parse, the factor falls
    ''' back to 1.
    ''' </summary>
    Private Sub BPickL1_OnClick(sender As Object, e As RoutedEventArgs)
        Dim lnz = Voids.GetLine(Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
        If lnz Is Nothing OrElse lnz.Length < 1 Then
            Exit Sub
        End If
        L1.Text = (lnz.Length * cbTiLe.Text.ToDouble(1)).ToString("0")

    End Sub

    ''' <summary>
    ''' Same as L1: picked length times the cbTiLe factor, rounded, written to L2; short or
    ''' cancelled picks change nothing.
    ''' </summary>
    Private Sub BPickL2_OnClick(sender As Object, e As RoutedEventArgs)
        Dim lnz = Voids.GetLine(Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
        If lnz Is Nothing OrElse lnz.Length < 1 Then
            Exit Sub
        End If
        L2.Text = (lnz.Length * cbTiLe.Text.ToDouble(1)).ToString("0")

    End Sub
    ''' <summary>
    ''' Segments from the last spacing picks; tinhlaisoluongthep adds lns1.Count and subtracts
    ''' lns2.Count, so these must be kept in step with tbL1/tbL2.
    ''' </summary>
    Public Property lns1 As List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve) = New List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve)
    Public Property lns2 As List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve) = New List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve)
    ''' <summary>
    ''' If the selection holds no dimensions, the user picks lines one at a time until a pick
    ''' returns nothing or a line of length 1 or less. Otherwise each selected rotated or aligned
    ''' dimension with a positive measurement and extension points at the same Y (within 0.1)
    ''' becomes a Line between those points. Sloped dimensions are therefore dropped.
    ''' </summary>
    Private Sub BPickBuocL1_OnClick(sender As Object, e As RoutedEventArgs)
        Dim lnx As List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve) = New List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve)
        Dim ids = EDs.Select(Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor, 0, "dim*")
        If ids.Count = 0 Then
            Dim lnz = Voids.GetLine(Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
            While lnz.IsNN AndAlso lnz.Length > 1
                lnx.Add(lnz)
                lnz = Voids.GetLine(Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
            End While
        Else
            ' The selected ids are cloned rather than opened, so the loop reads copies and the
            ' drawing's dimension objects are left untouched.
            For Each ent In GroupObjects.Clone(Of Global.Autodesk.AutoCAD.DatabaseServices.Entity)(ids, Nothing)
                If TypeOf ent Is Global.Autodesk.AutoCAD.DatabaseServices.RotatedDimension Then
                    Dim aid As Global.Autodesk.AutoCAD.DatabaseServices.RotatedDimension = ent
                    If aid.IsNN Then
                        If aid.Measurement > 0 AndAlso aid.XLine1Point.Y.Eq(aid.XLine2Point.Y, 0.1) Then
                            lnx.Add(New Global.Autodesk.AutoCAD.DatabaseServices.Line(aid.XLine1Point, aid.XLine2Point))
                        End If
                    End If
                ElseIf TypeOf ent Is Global.Autodesk.AutoCAD.DatabaseServices.AlignedDimension Then
                    Dim aid As Global.Autodesk.AutoCAD.DatabaseServices.AlignedDimension = ent
                    If aid.IsNN Then
                        If aid.Measurement > 0 AndAlso aid.XLine1Point.Y.Eq(aid.XLine2Point.Y, 0.1) Then
                            lnx.Add(New Global.Autodesk.AutoCAD.DatabaseServices.Line(aid.XLine1Point, aid.XLine2Point))
                        End If
                    End If

                End If
            Next
        End If

        ' Each segment contributes its bounding width minus KCMEP, so the cover is removed once
        ' per segment. For example, segments 1000 and 2000 with KCMEP 50 give 950 + 1950 = 2900.
        ' tbL1 is only overwritten when something was picked, but lns1 is replaced either way, so
        ' an empty pick still changes the count.
        If lnx.Count > 0 Then
            tbL1.Text = (lnx.Sum(Function(x) x.Bounds.Value.Width - KCMEP.Text.ToDouble(0))).ToString("0")
        End If
        lns1 = lnx
        tinhlaisoluongthep()


    End Sub

    ''' <summary>
    ''' Same collection as BPickBuocL1. Here the widths are summed without subtracting KCMEP, and
    ''' the segment count is later subtracted rather than added.
    ''' </summary>
    Private Sub BPickBuocL2_OnClick(sender As Object, e As RoutedEventArgs)
        Dim lnx As List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve) = New List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve)
        Dim ids = EDs.Select(Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor, 0, "dim*")
        If ids.Count = 0 Then
            Dim lnz = Voids.GetLine(Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
            While lnz.IsNN AndAlso lnz.Length > 1
                lnx.Add(lnz)
                lnz = Voids.GetLine(Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor)
            End While
        Else
            For Each ent In GroupObjects.Clone(Of Global.Autodesk.AutoCAD.DatabaseServices.Entity)(ids, Nothing)
                If TypeOf ent Is Global.Autodesk.AutoCAD.DatabaseServices.RotatedDimension Then
                    Dim aid As Global.Autodesk.AutoCAD.DatabaseServices.RotatedDimension = ent
                    If aid.IsNN Then
                        If aid.Measurement > 0 AndAlso aid.XLine1Point.Y.Eq(aid.XLine2Point.Y, 0.1) Then
                            lnx.Add(New Global.Autodesk.AutoCAD.DatabaseServices.Line(aid.XLine1Point, aid.XLine2Point))
                        End If
                    End If
                ElseIf TypeOf ent Is Global.Autodesk.AutoCAD.DatabaseServices.AlignedDimension Then
                    Dim aid As Global.Autodesk.AutoCAD.DatabaseServices.AlignedDimension = ent
                    If aid.IsNN Then
                        If aid.Measurement > 0 AndAlso aid.XLine1Point.Y.Eq(aid.XLine2Point.Y, 0.1) Then
                            lnx.Add(New Global.Autodesk.AutoCAD.DatabaseServices.Line(aid.XLine1Point, aid.XLine2Point))
                        End If
                    End If

                End If
            Next
        End If

        If lnx.Count > 0 Then
            tbL2.Text = (lnx.Sum(Function(x) x.Bounds.Value.Width)).ToString("0")
        End If
        lns2 = lnx
        tinhlaisoluongthep()

    End Sub

    ''' <summary>
    ''' Rebuilds SoluongDai from scratch and discards any total previously added through BAddSLDai.
    ''' Empty spacing boxes are first filled with "8a100" and "8a200".
    ''' </summary>
    Private Sub tinhlaisoluongthep()
        SoluongDai.Text = "0"
        Dim So_Luong_Thep = 0
        If String.IsNullOrEmpty(Buoc1.Text) Then
            Buoc1.Text = "8a100"
        End If
        If String.IsNullOrEmpty(Buoc2.Text) Then
            Buoc2.Text = "8a200"
        End If

        ' The spacing is the part after the last "A" (case-insensitive): "8a100" gives 100. Text
        ' without an "A" is read whole, so "150" gives 150. A value that fails to parse or is
        ' below 1 falls back to 100 for Buoc1 and 200 for Buoc2.
        Dim st1 = Buoc1.Text.ToUpper.Split("A"c)
        Dim st2 = Buoc2.Text.ToUpper.Split("A"c)

        Dim bc1 = st1.LastOrDefault.ToInt(0)
        If bc1 < 1 Then
            bc1 = 100
        End If

        Dim bc2 = st2.LastOrDefault.ToInt(0)
        If bc2 < 1 Then
            bc2 = 200
        End If

        ' Worked example: tbL1 2900 with spacing 100 and 2 segments gives 29 + 2 = 31; tbL2 3000
        ' with spacing 200 and 1 segment gives 15 - 1 = 14. The count is 45.
        So_Luong_Thep = (tbL1.Text.CDouble(0) / bc1) + lns1.Count + (tbL2.Text.CDouble(0) / bc2) - lns2.Count

        SoluongDai.Text = So_Luong_Thep.ToString("0")
    End Sub

    ' Method to highlight an entity by ObjectId
    Public Sub HighlightEntity(ByVal entityId As Global.Autodesk.AutoCAD.DatabaseServices.ObjectId)
        ' Highlighting changes only the display. The transaction is committed without changing
        ' stored data, and an id that is not an Entity is skipped by the TryCast.
        Dim doc As Global.Autodesk.AutoCAD.ApplicationServices.Document = Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Global.Autodesk.AutoCAD.DatabaseServices.Database = doc.Database

        ' Start a transaction to access the drawing database
        Using tr As Global.Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            ' Open the entity
            Dim entity As Global.Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(tr.GetObject(entityId, Global.Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Global.Autodesk.AutoCAD.DatabaseServices.Entity)

            ' Check if the entity was successfully opened
            If entity IsNot Nothing Then
                ' Highlight the entity
                entity.UpgradeOpen()
                entity.Highlight()
            End If

            ' Commit the transaction
            tr.Commit()
        End Using
    End Sub

    ' Method to highlight multiple entities by ObjectIds
    Public Sub HighlightEntity(ByVal entityIds As Global.Autodesk.AutoCAD.DatabaseServices.ObjectId())
        ' All ids are opened in one transaction; ids that do not resolve to an Entity are skipped.
        Dim doc As Global.Autodesk.AutoCAD.ApplicationServices.Document = Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Global.Autodesk.AutoCAD.DatabaseServices.Database = doc.Database

        ' Start a transaction to access the drawing database
        Using tr As Global.Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            ' Loop through each ObjectId and highlight
            For Each entityId As Global.Autodesk.AutoCAD.DatabaseServices.ObjectId In entityIds
                ' Open the entity
                Dim entity As Global.Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(tr.GetObject(entityId, Global.Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Global.Autodesk.AutoCAD.DatabaseServices.Entity)

                ' Check if the entity was successfully opened
                If entity IsNot Nothing Then
                    ' Highlight the entity
                    entity.UpgradeOpen()
                    entity.Highlight()
                End If
            Next

            ' Commit the transaction
            tr.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Reverses HighlightEntity for one id, opening it in its own transaction on the active
    ''' document.
    ''' </summary>
    Public Sub UnhighlightEntity(ByVal entityId As Global.Autodesk.AutoCAD.DatabaseServices.ObjectId)
        Dim doc As Global.Autodesk.AutoCAD.ApplicationServices.Document = Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Global.Autodesk.AutoCAD.DatabaseServices.Database = doc.Database

        ' Start a transaction to access the drawing database
        Using tr As Global.Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            ' Open the entity
            Dim entity As Global.Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(tr.GetObject(entityId, Global.Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Global.Autodesk.AutoCAD.DatabaseServices.Entity)

            ' Check if the entity was successfully opened
            If entity IsNot Nothing Then
                ' Unhighlight the entity
                entity.UpgradeOpen()
                entity.Unhighlight()
            End If

            ' Commit the transaction
            tr.Commit()
        End Using
    End Sub

    ' Method to unhighlight multiple entities by ObjectIds
    Public Sub UnhighlightEntity(ByVal entityIds As List(Of Global.Autodesk.AutoCAD.DatabaseServices.ObjectId))
        ' Takes a List rather than an array, so BAddSLDai can pass its collected id lists
        ' directly.
        Dim doc As Global.Autodesk.AutoCAD.ApplicationServices.Document = Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Global.Autodesk.AutoCAD.DatabaseServices.Database = doc.Database

        ' Start a transaction to access the drawing database
        Using tr As Global.Autodesk.AutoCAD.DatabaseServices.Transaction = db.TransactionManager.StartTransaction()
            ' Loop through each ObjectId and unhighlight
            For Each entityId As Global.Autodesk.AutoCAD.DatabaseServices.ObjectId In entityIds
                ' Open the entity
                Dim entity As Global.Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(tr.GetObject(entityId, Global.Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Global.Autodesk.AutoCAD.DatabaseServices.Entity)

                ' Check if the entity was successfully opened
                If entity IsNot Nothing Then
                    ' Unhighlight the entity
                    entity.UpgradeOpen()
                    entity.Unhighlight()
                End If
            Next

            ' Commit the transaction
            tr.Commit()
        End Using
    End Sub

    ''' <summary>
    ''' Repeatedly prompts for nested text until the prompt returns anything other than OK, such as
    ''' cancel. The containers of each pick are highlighted so the user can see what was taken. A
    ''' repeat pick of the same object only prints a notice and is not counted twice. Both lists are
    ''' unhighlighted once the loop ends. The document stays locked for the whole loop.
    ''' </summary>
    Private Sub BAddSLDai_OnClick(sender As Object, e As RoutedEventArgs)
        Using Eds.DOC.LockDocument
            Dim selectedEnts As List(Of Global.Autodesk.AutoCAD.DatabaseServices.ObjectId) = New List(Of Global.Autodesk.AutoCAD.DatabaseServices.ObjectId)
            Dim containerEnts As List(Of Global.Autodesk.AutoCAD.DatabaseServices.ObjectId) = New List(Of Global.Autodesk.AutoCAD.DatabaseServices.ObjectId)
            Dim ed As Global.Autodesk.AutoCAD.EditorInput.Editor = Curs.Editor

            Dim nestedEntOptions As New Global.Autodesk.AutoCAD.EditorInput.PromptNestedEntityOptions("Chọn đối tượng Text")
            Dim nestedEntRes As Global.Autodesk.AutoCAD.EditorInput.PromptNestedEntityResult
            nestedEntRes = ed.GetNestedEntity(nestedEntOptions)

            While (nestedEntRes.Status = Global.Autodesk.AutoCAD.EditorInput.PromptStatus.OK)

                If selectedEnts.Contains(nestedEntRes.ObjectId) Then
                    ed.WriteMessage(vbLf & "Đã chọn rồi")
                    nestedEntRes = ed.GetNestedEntity(nestedEntOptions)
                Else
                    selectedEnts.Add(nestedEntRes.ObjectId)
                    Dim listIds = nestedEntRes.GetContainers
                    HighlightEntity(listIds)
                    containerEnts.AddRange(listIds)

                    ' The number is read from the whole text first. If that gives 0, the leading
                    ' digits are used instead: "12T" yields 12 through the digit scan. Text
                    ' without leading digits gives 0 and adds nothing. Each positive value is
                    ' added to the current SoluongDai, so the total builds on whatever
                    ' tinhlaisoluongthep produced.
                    Dim txt = Tao_Thep.Ents.Textstring(nestedEntRes.ObjectId, Nothing)
                    If Not String.IsNullOrEmpty(txt) Then
                        Dim val = txt.ToInt(0)
                        Dim lst As List(Of Char) = New List(Of Char)
                        For Each vl In txt
                            If Char.IsNumber(vl) Then
                                lst.Add(vl)
                            Else
                                Exit For
                            End If
                        Next
                        If val = 0 Then val = New String(lst.ToArray).CInt(0)
                        If val > 0 Then
                            SoluongDai.Text = (SoluongDai.Text.CInt(0) + val).ToString

                        End If

                    End If
                    nestedEntRes = ed.GetNestedEntity(nestedEntOptions)

                End If

            End While
            UnhighlightEntity(selectedEnts)
            UnhighlightEntity(containerEnts)
        End Using


    End Sub
    ''' <summary>
    ''' Returns the bar diameter from Buoc1 with the same rule as BAddSLDai: the whole text as an
    ''' integer, or else its leading digits. "8a100" gives "8" through the digit scan, and text with
    ''' no leading digits gives "0".
    ''' </summary>
    Private Function GetDK() As String
        Dim dkst = Buoc1.Text
        Dim dk = dkst.ToInt(0)
        Dim lst As List(Of Char) = New List(Of Char)
        For Each vl In dkst
            If Char.IsNumber(vl) Then
                lst.Add(vl)
            Else
                Exit For
            End If
        Next
        If dk = 0 Then dk = New String(lst.ToArray).CInt(0)
        Return dk.ToString
    End Function
    ''' <summary>
    ''' Requires Shop_Thep_Dam.MyCommands._ShopThepWPF to exist, since the member name and member
    ''' count are read from it. SLA is the stirrup count times that member count.
    ''' </summary>
    Private Sub BVeThepDai_OnClick(sender As Object, e As RoutedEventArgs)
        Using Eds.DOC.LockDocument
            TongHopBlockSteels.InitBLocks(Global.Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase)
        End Using
        ' "Đai vuông" maps to block "TH.14" and uses both L1 and L2. Any other type maps to "TH.3"
        ' with L1 forced to zero. Later steps branch on whether Block contains "14" or "3".
        Dim thep = New Tao_Thep.SteelInfor With {.SH = SH.Text,
            .Block = If(cbLoaiDai.Text.Equals("Đai vuông"), "TH.14", "TH.3"),
            .L1 = If(cbLoaiDai.Text.Equals("Đai vuông"), L1.Text.ToDouble(0), "0"),
            .L2 = If(cbLoaiDai.Text.Equals("Đai vuông"), L2.Text.ToDouble(0), L2.Text.ToDouble(0)),
            .M = M.Text,
            .CauKien = Shop_Thep_Dam.MyCommands._ShopThepWPF.TenCK.Text,
            .DK = GetDK(),
            .SL1 = SoluongDai.Text.ToInt(0),
            .SLA = SoluongDai.Text.ToInt(0) * Shop_Thep_Dam.MyCommands._ShopThepWPF.SoluongCK.Text.ToInt(0)
            }
        thep.Convert()
        Dim pt = Global.Autodesk.AutoCAD.Geometry.Point3d.Origin
        Dim cvv = thep.DrawCurve
        If cvv IsNot Nothing Then
            ' Moves the curve so its bounding-box minimum sits at the origin. The jig and the
            ' later displacement by pt can then treat pt as the lower-left placement point.
            cvv.TransformBy(Global.Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(-cvv.Bounds.Value.MinPoint.GetAsVector))

            ' pt was just set to the origin, so this test always passes and the jig always runs.
            ' Cancelling it leaves without adding anything to the drawing.
            If pt.Dist2d(Global.Autodesk.AutoCAD.Geometry.Point3d.Origin) < 1 Then

                Dim col = New Global.Autodesk.AutoCAD.DatabaseServices.DBObjectCollection
                col.Add(cvv)
                Dim r = Tao_Thep.Jigs.JigTranslationWithoutBasePoint(col, pt, "", "", "Chon diem dat: ")
                If r <> Global.Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Exit Sub
            End If

            cvv.TransformBy(Global.Autodesk.AutoCAD.Geometry.Matrix3d.Displacement(pt.GetAsVector))
            Dim doc = Global.Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
            Dim id = Global.Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
            Using doc.LockDocument
                Xdatas.AddXdata(cvv, "MIVELIA.MBD.TCT.MB", 1)
                If thep.Block.Contains("14") Then
                    ' DAI is the cut length. For the "14" shape it is 2 × (L1 + L2 + M): L1 200,
                    ' L2 400, M 50 gives 1300. For the other shape it is L2 + 2 × M: 400 and 50
                    ' give 500.
                    thep.DAI = (2 * (thep.L1.CDouble(0) + thep.L2.CDouble(0) + thep.M.CDouble(0))).ToString("0")
                Else
                    thep.DAI = (thep.L2.CDouble(0) + 2 * thep.M.CDouble(0)).ToString("0")
                End If
                ' The record is saved on the curve before it is added to the database. The
                ' annotation step reads it back from the stored curve rather than using the
                ' in-memory object.
                thep.SaveTo(cvv)
                id = cvv.ToDatabase(Nothing, Nothing, -1)
            End Using
            Using doc.LockDocument
                Using tr = doc.TransactionManager.StartTransaction
                    Dim btr As Global.Autodesk.AutoCAD.DatabaseServices.BlockTableRecord = TryCast(tr.GetObject(doc.Database.CurrentSpaceId, Global.Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Global.Autodesk.AutoCAD.DatabaseServices.BlockTableRecord)
                    ' Opened with openErased set to true, so the curve is still found even if it
                    ' was erased between the two locks. It is read back as a
                    ' Mat_Bang_Dam.SteelInfor, the type TaoGhiChuThepDai expects. len is False, so
                    ' the label omits the length.
                    Dim addedObj As Global.Autodesk.AutoCAD.DatabaseServices.Curve = TryCast(tr.GetObject(id, Global.Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite, False, True), Global.Autodesk.AutoCAD.DatabaseServices.Curve)
                    Dim _stb = Mat_Bang_Dam.SteelInfor.ReadFrom(addedObj)
                    TaoGhiChuThepDai(_stb, addedObj.ConvertToList, tr, btr, False)
                    tr.Commit()
                End Using

            End Using
        End If

    End Sub

    ''' <summary>
    ''' Builds the annotation for each curve and returns the circle, both texts and the dimensions;
    ''' the leader is added to the drawing but not returned. The leader, circle and texts go through
    ''' the given transaction and block record, while the dimensions are written through their own
    ''' call.
    ''' </summary>
    Public Function TaoGhiChuThepDai(ByVal st As Mat_Bang_Dam.SteelInfor, ByVal cvs As List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve), ByVal tr As Global.Autodesk.AutoCAD.DatabaseServices.Transaction, ByVal btr As Global.Autodesk.AutoCAD.DatabaseServices.BlockTableRecord, Optional ByVal len As Boolean = False) As List(Of Global.Autodesk.AutoCAD.DatabaseServices.Entity)
        Dim enz As List(Of Global.Autodesk.AutoCAD.DatabaseServices.Entity) = New List(Of Global.Autodesk.AutoCAD.DatabaseServices.Entity)
        Dim dms = Tbls.Search(Global.Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase, "SDIM25", Tbls.TBType.DimStyle)
        ' Text height comes from the settings palette and is never below 1. The leader, circle and
        ' label offsets all scale with it.
        Dim tsize = Math.Max(Shop_Thep_Dam.MyCommands._ShopThepSettingsWPF.tbChieuCaoText.Text.CDouble(1), 1)

        Dim _tick = "_ArchTick"
        Dim ti = Tbls.Search(Global.Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase, _tick, Tbls.TBType.Block)
        For Each lnx As Global.Autodesk.AutoCAD.DatabaseServices.Curve In cvs
            ' Curves of length 5 or less are skipped, as are records with SH, DK, SL1 and DAI all
            ' empty.
            If lnx.Length <= 5 Then Continue For


            '' bỏ qua nếu không có thông số ghi chú thép
            If st.SH = "" AndAlso st.DK = "" AndAlso st.SL1 = "" AndAlso st.DAI = "" Then
                Continue For
            End If

            Dim d1 = 0.5 * lnx.Length
            Dim pt1 = lnx.GetPointAtDist(0.5 * lnx.Length)



            ' The default anchor is the curve's mid-length point. For shapes wider than 1 it moves
            ' to the point closest to the top-centre of the bounds ("3" blocks) or to the
            ' left-middle (other blocks). d1 is set one unit past that anchor along the curve.
            If lnx.Bounds.Value.Width > 1 Then
                If st.Block.Contains("3") Then
                    Dim ptz = New Global.Autodesk.AutoCAD.Geometry.Point3d(0.5 * lnx.Bounds.Value.MinPoint.X + 0.5 * lnx.Bounds.Value.MaxPoint.X, lnx.Bounds.Value.MaxPoint.Y, 0)
                    pt1 = lnx.GetClosestPointTo(ptz, False)
                    d1 = lnx.GetDistAtPoint(pt1) + 1
                Else

                    Dim ptz = New Global.Autodesk.AutoCAD.Geometry.Point3d(lnx.Bounds.Value.MinPoint.X, 0.5 * lnx.Bounds.Value.MinPoint.Y + 0.5 * lnx.Bounds.Value.MaxPoint.Y, 0)
                    pt1 = lnx.GetClosestPointTo(ptz, False)
                    d1 = lnx.GetDistAtPoint(pt1) + 1
                End If

            End If


            Dim pt2 = lnx.GetPointAtDist(d1)

            Dim _start As Global.Autodesk.AutoCAD.Geometry.Point3d = pt1
            Dim _end As Global.Autodesk.AutoCAD.Geometry.Point3d = pt2

            ' Orders the two points left to right, and bottom to top when their X values agree
            ' within 0.1.
            If _start.X > _end.X Or (_start.X.Eq(_end.X, 0.1) And _start.Y > _end.Y) Then
                _start = pt2
                _end = pt1
            End If

            Dim startLy As Global.Autodesk.AutoCAD.Geometry.Point3d = _start
            Dim endLy As Global.Autodesk.AutoCAD.Geometry.Point3d = _end

            Dim ld0 = New Global.Autodesk.AutoCAD.DatabaseServices.Leader()
            ' The dimension style "SDIM25" and the arrow block "_ArchTick" are applied only when
            ' they exist in the working database; otherwise the leader keeps its defaults.
            If Not dms.IsNull Then
                ld0.DimensionStyle = dms
            End If

            If Not ti.IsNull Then
                ld0.Dimldrblk = ti
            End If
            ld0.SetDatabaseDefaults()
            ld0.AppendVertex(pt1)

            ' For "14" the leader runs straight left by 5 × text height. Otherwise it rises 2.5 ×
            ' height and then runs right 5 × height. With height 2.5 that is 12.5 left, or 6.25 up
            ' and then 12.5 right.
            If st.Block.Contains("14") Then
                ld0.AppendVertex(pt1 + New Global.Autodesk.AutoCAD.Geometry.Vector3d(-5 * tsize, 0, 0))
                startLy = ld0.VertexAt(0)
                endLy = ld0.VertexAt(1)
            Else
                ld0.AppendVertex(pt1 + New Global.Autodesk.AutoCAD.Geometry.Vector3d(0, 2.5 * tsize, 0))
                ld0.AppendVertex(pt1 + New Global.Autodesk.AutoCAD.Geometry.Vector3d(5 * tsize, 2.5 * tsize, 0))
                startLy = ld0.VertexAt(1)
                endLy = ld0.VertexAt(2)
            End If


            Tbls.SetLayer(ld0, mdl_setup_sxcad.LA_DIM)
            ' Every note entity is tagged with the source curve's ObjectId under "MIVELIA.TTH.NOTE",
            ' along with its role: LEADER, CC, SH or SL1DK.
            Xdatas.AddXdata(ld0, "MIVELIA.TTH.NOTE", "LEADER", lnx.ObjectId)
            ld0.ToDatabase(tr, btr)

            Dim v_xaxiz As Global.Autodesk.AutoCAD.Geometry.Vector3d = Global.Autodesk.AutoCAD.Geometry.Vector3d.XAxis


            ' The circle has a radius of one text height and its centre sits one radius beyond the
            ' leader end, on the side the leader points to. Its edge therefore touches the leader
            ' end.
            Dim cci = If(st.Block.Contains("14"), New Global.Autodesk.AutoCAD.DatabaseServices.Circle(ld0.EndPoint - v_xaxiz * tsize, Global.Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, tsize),
                                                New Global.Autodesk.AutoCAD.DatabaseServices.Circle(ld0.EndPoint + v_xaxiz * tsize, Global.Autodesk.AutoCAD.Geometry.Vector3d.ZAxis, tsize))

            Tbls.SetLayer(cci, mdl_setup_sxcad.LA_DIM)
            Xdatas.AddXdata(cci, "MIVELIA.TTH.NOTE", "CC", lnx.ObjectId)
            cci.ToDatabase(tr, btr)
            enz.Add(cci)


            Dim t1 As New Global.Autodesk.AutoCAD.DatabaseServices.DBText()
            t1.SetDatabaseDefaults()
            t1.Height = tsize
            ' The mark is centred in the circle. A missing mark shows "???" in colour 1, while a
            ' present one uses colour 256 (ByLayer). Rotation is the X axis angle on the default
            ' plane, which is 0.
            t1.TextString = If(st.SH.NotNullOrEmptyString, st.SH, "???")
            Tbls.SetTextStyle(t1, "STEXT")
            Tbls.SetLayer(t1, mdl_setup_sxcad.LA_TEXT)
            t1.VerticalMode = Global.Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
            t1.HorizontalMode = Global.Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
            t1.Position = cci.Center
            t1.AlignmentPoint = cci.Center
            t1.Rotation = v_xaxiz.AngleOnPlane(New Global.Autodesk.AutoCAD.Geometry.Plane)
            t1.WidthFactor = 0.7
            t1.ColorIndex = If(String.IsNullOrWhiteSpace(st.SH), 1, 256)
            Xdatas.AddXdata(t1, "MIVELIA.TTH.NOTE", "SH", lnx.ObjectId)
            t1.ToDatabase(tr, btr)
            enz.Add(t1)


            ' The clone reuses height, style, layer and width factor. It has no ObjectId of its
            ' own, so it can be added as a second entity. Its text reads count, the "%%c" diameter
            ' symbol and the diameter, for example "45%%c8", with "-L=1300" appended only when len
            ' is True.
            t1 = DirectCast(t1.Clone, Global.Autodesk.AutoCAD.DatabaseServices.DBText)
            t1.SetDatabaseDefaults()
            t1.HorizontalMode = Global.Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
            t1.VerticalMode = Global.Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextBase
            t1.TextString = st.SL1 & "%%c" & st.DK & If(len, "-" & "L=" & CDouble(st.DAI, 0).ToString("0"), "")
            t1.AdjustAlignment(Global.Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase)

            ' The label is centred 50 units plus half its own width from the leader end, on the
            ' side opposite the circle. Its bounds are taken after AdjustAlignment so the width is
            ' current. A blank diameter or one below 2 turns it colour 1.
            t1.AlignmentPoint = If(st.Block.Contains("14"), ld0.EndPoint + v_xaxiz * (50 + 0.5 * t1.Bounds.Value.Width), ld0.EndPoint - v_xaxiz * (50 + 0.5 * t1.Bounds.Value.Width))
            t1.ColorIndex = If(String.IsNullOrWhiteSpace(st.DK) OrElse st.DK.CInt(0) < 2, 1, 256)
            Xdatas.AddXdata(t1, "MIVELIA.TTH.NOTE", "SL1DK", lnx.ObjectId)
            t1.ToDatabase(tr, btr)
            enz.Add(t1)


            ' CH sets the length of the diagonal segment in the "14" case. It comes from M, at
            ' least 1, and stays 10 when M is empty.
            Dim CH As Integer = 10
            If st.Block.Contains("14") Then
                If Not String.IsNullOrEmpty(st.M) Then
                    CH = Math.Max(1, st.M.CInt(1))
                End If
            End If
            ' Shapes other than "14" get one dimension along the bottom edge of the bounds. The
            ' "14" shape gets three: the right edge, the bottom edge, and a segment of length CH
            ' running from the top-right corner toward the lower left.
            Dim val2d = If(Not st.Block.Contains("14"),
                                       New List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve) From
                                       {
                                           New Global.Autodesk.AutoCAD.DatabaseServices.Line(lnx.Bounds.Value.BottomRight, lnx.Bounds.Value.BottomLeft)
                                            },
            New List(Of Global.Autodesk.AutoCAD.DatabaseServices.Curve) From
            {
            New Global.Autodesk.AutoCAD.DatabaseServices.Line(lnx.Bounds.Value.TopRight, lnx.Bounds.Value.BottomRight),
            New Global.Autodesk.AutoCAD.DatabaseServices.Line(lnx.Bounds.Value.BottomRight, lnx.Bounds.Value.BottomLeft),
            New Global.Autodesk.AutoCAD.DatabaseServices.Line(lnx.Bounds.Value.MaxPoint, lnx.Bounds.Value.MaxPoint - New Global.Autodesk.AutoCAD.Geometry.Vector3d(1, 1, 0).GetNormal * CH)
            })

            For Each ex In val2d
                If ex.Length() < 5 Then
                    Continue For
                End If


                ' Measured along each segment's own angle, with the dimension line passing through
                ' its start point and an empty override text, so the measured value is shown.
                Dim dim2 = New Global.Autodesk.AutoCAD.DatabaseServices.RotatedDimension(GetAngleTo(ex.StartPoint, ex.EndPoint), ex.StartPoint, ex.EndPoint, ex.StartPoint, "", dms)


                Dim txtHi = tsize
                ' Dimtxt is divided by the style's Dimscale so the printed text matches tsize. For
                ' example, tsize 2.5 with Dimscale 20 gives 0.125. When Dimscale is 0.001 or less,
                ' tsize is used as is.
                If txtHi > 0.001 Then
                    dim2.Dimtxt = txtHi
                    If dim2.Dimscale > 0.001 Then
                        txtHi /= dim2.Dimscale
                        dim2.Dimtxt = txtHi
                    End If
                End If

                Tbls.SetLayer(dim2, mdl_setup_sxcad.LA_DIM)

                ' Arrow blocks are cleared and both dimension and extension lines are suppressed,
                ' so only the measured text in colour 3 remains visible.
                dim2.Dimblk1 = Global.Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                dim2.Dimblk2 = Global.Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                dim2.Dimblk = Global.Autodesk.AutoCAD.DatabaseServices.ObjectId.Null
                dim2.Dimsd1 = True
                dim2.Dimsd2 = True
                dim2.Dimse1 = True
                dim2.Dimse2 = True
                dim2.Dimclrt = Global.Autodesk.AutoCAD.Colors.Color.FromColorIndex(Global.Autodesk.AutoCAD.Colors.ColorMethod.ByAci, 3)

                ' Segments that are horizontal or vertical within 0.1 get Dimtad 4. The diagonal
                ' keeps the style's placement.
                If ex.StartPoint.Y.Eq(ex.EndPoint.Y, 0.1) OrElse ex.StartPoint.X.Eq(ex.EndPoint.X, 0.1) Then
                    dim2.Dimtad = 4
                End If

                dim2.ToDatabase(Nothing, Nothing, -1)
                Xdatas.AddXdata(dim2, "MIVELIA.TTH.NOTE", "SL1DK", lnx.ObjectId)

                enz.Add(dim2)
            Next


        Next


        Return enz
    End Function


End Class

' Defines AutoCAD commands for a structural drafting plugin. They read steel-bar blocks or text
' tables into component records and draw a summary, and maintain a block lookup dictionary held in
' cmdReadSTables.dics and saved as alternating key/value lines. Others dimension block groups
' against axis lines, open palettes, delete or build 3D objects tagged by XData application names,
' and nest formwork panels onto stock sheets. Palettes and WPF controls live in shared fields,
' created on first use and reused by later commands. NEST_VK_VALLAVAN fills the shared _PanelMap
' that NEST_FIND_VALLAVAN reads, so the find command needs a nesting run first.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Application
Imports Microsoft.VisualBasic
Imports acadApp = Autodesk.AutoCAD.ApplicationServices.Application
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam.Mat_Bang_Dam
Imports acadWin = Autodesk.AutoCAD.Windows
Imports vallavan.Mat_Bang_Dam.BKMPaletteUSs
Imports System.IO

Namespace Mat_Bang_Dam
''' <summary>
''' Most commands are Shared. MBSDel3d, MBSMake3d, MCDel3d, MCMake3d, MDMake3d and ThMake3d are
''' declared without Shared, so AutoCAD creates an instance of this class for the document in order
''' to run them.
''' </summary>
Public Class MyCommands


    ''' <summary>
    ''' Shared fields persist across documents and command runs for as long as the assembly stays
    ''' loaded. Fields without New start as Nothing and are created by the command that first shows
    ''' them. Fields with New are built when the class's shared members are first initialized.
    ''' </summary>
    Public Shared _MBGMPaletteSet As MBGMPaletteSet
    Public Shared _TaoGMWPF As TaoGMWPF
    Public Shared _EditGMWPF As EditGMWPF
    ''' <summary>
    ''' TKS_VALLAVAN reads the TenCK and SoluongCK text boxes of this instance. Whatever was typed
    ''' there feeds the steel summary even when the control is not on screen.
    ''' </summary>
    Public Shared taodamwpf As New TaoDamWPF
    Public Shared taocotwpf As New TaoCotWPF
    Public Shared theplop As New ThepLop
    Public Shared thepmien As New ThepMien
    Public Shared thepsan As New ThepSan
    Public Shared readEtabwpf As New THKLSanEtabsWPF
    Public Shared thklcdswpf As New THKLCDSWPF
    Public Shared thkltuong As New THKLTuong2WPF
    Public Shared thkldamwpf As New THKLDamWPF
    Public Shared _TaoMBWPF As New TaoMBWPF

    ''' <summary>
    ''' MBD_VALLAVAN and the VTS commands share one BKMPalette. Whichever runs first creates it, and
    ''' the others only make it visible and switch tabs.
    ''' </summary>
    Public Shared t1palette As BKMPalette
    Public Shared thcds1palette As THKLCDSPalette
    Public Shared thdampalette As THKLDAMPalette


    Public Shared _VeTamDanPaletteSet As VeTamDanPaletteSet
    Public Shared _VeTamDanWPF As VeTamDanWPF

    Public Shared _MBMBPaletteSet As MBMBPaletteSet


    Public Shared _BoTri_GiaoPaletteSet As BoTri_GiaoPaletteSet
    Public Shared _GiaoNemWPF As GiaoNemWPF
    Public Shared _GiaoRinglockWPF As GiaoRinglockWPF
    Public Shared _Tao3DWPF As Tao3DGiaoWPF
    ''' <summary>
    ''' Nothing in this class assigns this field. NestVanKhuon_VALLAVAN pushes its result table
    ''' through the ?. operator, so the push happens only when other code has set the field.
    ''' </summary>
    Public Shared _NestingWPF As NestingWPF
    Public Shared _CaiDatGiaoWPF As CaiDatGiaoWPF


#Region "GARNOVO Read table"
    ''' <summary>
    ''' Collects components over several selection rounds. Each round's entities go through
    ''' GetCKFromBlock, and the results accumulate in ckInfor. The loop ends when a selection comes
    ''' back empty or a round yields no component. Components gathered in earlier rounds are still
    ''' drawn as one table.
    ''' </summary>
    <CommandMethod("GARNOVO_RUN_VALLAVAN", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub cmd_REadSteelsTable()
        Dim ed As Editor = EDs.ED()


        Dim plans As List(Of Plan) = ed.GetPlans(Nothing)

        ' Both initialisations run before the first GetCKFromBlock call. That call looks block
        ' names up in cmdReadSTables.dics to decide which blocks count as steel.
        Khoi_Tao_sxcad()
        cmdReadSTables.InitDics()

        Dim ckInfor As New List(Of CauKienInfor)
        Dim ids = ed.Select(0, "*INSERT,*LINE,Text")

        Do While ids.Count > 0
            Dim cks = GetCKFromBlock(ids)
            ' A round that yields nothing prints a message and stops the whole loop instead of
            ' asking again, so one unusable selection ends collection.
            If cks Is Nothing OrElse cks.Count = 0 Then
                EDs.WriteLine("Không tìm thấy cấu kiện trong block đã chọn. Vui lòng chọn lại!", "")
                Exit Do
            End If

            ckInfor.AddRange(cks)

            ids = ed.Select(0, "*INSERT,*LINE,Text")
        Loop
        ' DrawTable runs only when at least one component was gathered; cancelling the first
        ' selection draws nothing.
        If ckInfor.Any Then
            TongHopBlockSteels.DrawTable(ckInfor)
        End If

    End Sub

    ''' <summary>Đọc cấu kiện và thanh thép từ các block/text/line đã chọn.</summary>
    Public Shared Function GetCKFromBlock(ids As List(Of ObjectId)) As List(Of CauKienInfor)
        ' Classifies the selected entities inside one transaction, then builds components in one
        ' of two ways. If any steel block was found, steel blocks are assigned to header blocks by
        ' height. Otherwise, if more than five texts were selected, they are read as a table with
        ' one bar per row. Header blocks always become components, even without steel. When
        ' neither branch applies, the result holds only the header components.
        Dim cks As New List(Of CauKienInfor)
        Dim db As Database = EDs.DOC().Database
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim steelBlocks As New List(Of BlockReference)
            Dim lineCurves As New List(Of Curve)
            Dim texts As New List(Of DBText)
            For Each id As ObjectId In ids
                ' Objects are opened for write and the transaction is committed at the end, so any
                ' changes the helpers make to these entities are kept.
                Dim ent = TryCast(tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), Entity)
                ' Lines and texts are recognised by matching the object class name with Any. Block
                ' references are recognised by a cast.
                If id.ObjectClass.Name.Any("Line") Then lineCurves.Add(TryCast(ent, Curve))
                If id.ObjectClass.Name.Any("text") Then texts.Add(TryCast(ent, DBText))
                Dim bRef = TryCast(ent, BlockReference)
                If bRef IsNot Nothing Then
                    Dim blockName = bRef.RealName()
                    ' A block whose name matches "b.bangdauck" is a component header. Its TenCK
                    ' attribute names the component, and its SoluongCK attribute, passed through
                    ' GetIncrement, gives the count. Its Steels list starts empty and is filled
                    ' below.
                    If blockName.Any("b.bangdauck") Then
                        cks.Add(New CauKienInfor With {
                            .TenCK = bRef.Attribute("TenCK", Nothing),
                            .SoluongCK = bRef.Attribute("SoluongCK", Nothing).GetIncrement(),
                            .BlockReference = bRef,
                            .Steels = New List(Of SteelInfor)})
                    ElseIf blockName.Any("th.", "TK_", "TK", "dang") OrElse cmdReadSTables.dics.ContainsKey(blockName) Then
                        steelBlocks.Add(bRef)
                    End If
                End If
            Next

            ' Steel blocks take priority. The text-table branch runs only when no steel block was
            ' selected and more than five texts were.
            If steelBlocks.Count > 0 Then
                ' Block thép: gán vào cấu kiện theo dải cao độ của bảng đầu cấu kiện
                steelBlocks = steelBlocks.OrderBy(Function(x) -x.Position.Y).ToList
                ' Both lists are sorted by descending Y (the key is negated). Headers and steel
                ' blocks are therefore handled from the top of the drawing down, and each
                ' component's bars come out in top-down order.
                cks = cks.OrderBy(Function(x) -x.BlockReference.Position.Y).ToList
                Dim usedBlocks As New List(Of BlockReference)
                For Each ck In cks
                    ' A steel block belongs to a header when its insertion Y lies in the header's
                    ' bounding band shifted down by one unit. Example: header bounds from Y 100 to
                    ' 140 give the band 99 to 139, so a steel block inserted at Y 120 joins that
                    ' component. A block that falls inside two overlapping bands is read once for
                    ' each header.
                    For Each bRef In steelBlocks.Where(Function(x) Maths.Inside(x.Position.Y, ck.BlockReference.Bounds.Value.MinPoint.Y - 1, ck.BlockReference.Bounds.Value.MaxPoint.Y - 1))
                        ' GetSteelFormOther receives the component name and returns Nothing when
                        ' the block can't be read as a bar. Such blocks are not marked used and
                        ' are tried again below as leftovers.
                        Dim steel = cmdReadSTables.GetSteelFormOther(bRef, ck.TenCK)
                        If steel IsNot Nothing Then
                            ck.Steels.Add(steel)
                            usedBlocks.Add(bRef)
                        End If
                    Next
                Next
                ' Steel blocks that no header claimed are gathered into one extra component. Its
                ' name comes from a picked text, or stays "Khong ten" when the pick returns an
                ' empty string. Its count starts at "01".
                If steelBlocks.Count > usedBlocks.Count Then
                    Dim ckName As String = "Khong ten"
                    Dim ckCount As String = "01"
                    Dim nameText = cmdReadSTables.GetNText(EDs.ED(), vbLf & "Chọn tên Cấu kiện: ", True)
                    If nameText <> "" Then ckName = nameText
                    Dim otherCk As New CauKienInfor With {.TenCK = ckName, .SoluongCK = ckCount, .Steels = New List(Of SteelInfor)}
                    For Each bRef In steelBlocks.Except(usedBlocks)
                        Dim steel = cmdReadSTables.GetSteelFormOther(bRef, otherCk.TenCK)
                        If steel IsNot Nothing Then otherCk.Steels.Add(steel)
                    Next
                    If otherCk.Steels.Count > 0 Then
                        cks.Add(otherCk)
                        ' The count is recomputed from the first bar as SLA divided by SL1, with 1
                        ' given to Maths.CInt as the fallback for each. Example: SLA "24" and SL1
                        ' "6" give "4". The object is already in cks, so setting the count after
                        ' Add still updates the listed component.
                        otherCk.SoluongCK = CStr(Maths.CInt(otherCk.Steels(0).SLA, 1) / Maths.CInt(otherCk.Steels(0).SL1, 1))
                    End If
                End If
            ElseIf texts.Count > 5 Then
                ' Bảng thống kê dạng text: mỗi hàng là một thanh thép
                texts = texts.OrderBy(Function(x) -x.MiddleCenter().Y).ThenBy(Function(x) x.MiddleCenter().X).ToList
                ' The texts were just sorted top to bottom and then left to right, so each row is
                ' found from its top-left remaining text. A table component is named from a picked
                ' text, or "Khong ten" when the pick is empty.
                Dim ckName As String = "Khong ten"
                Dim ckCount As String = "01"
                Dim nameText = cmdReadSTables.GetNText(EDs.ED(), vbLf & "Chọn tên Cấu kiện: ", True)
                If nameText <> "" Then ckName = nameText
                Dim textCk As New CauKienInfor With {.TenCK = ckName, .SoluongCK = ckCount, .Steels = New List(Of SteelInfor)}
                Dim usedTexts As New List(Of DBText)
                ' Each text not yet used defines a row: every unused text whose centre Y lies
                ' within 1.5 text heights of it, ordered left to right. Example: a 2.5-high text
                ' centred at Y 100 collects texts centred between Y 96.25 and 103.75.
                For Each txt In texts
                    If usedTexts.Contains(txt) Then Continue For
                    Dim rowTexts = texts.Except(usedTexts).Where(Function(x) Maths.Inside(x.MiddleCenter().Y, txt.MiddleCenter().Y - txt.Height * 1.5, txt.MiddleCenter().Y + txt.Height * 1.5)).OrderBy(Function(x) x.MiddleCenter().X).ToList
                    ' Rows with fewer than seven cells, such as titles and headers, are skipped.
                    ' Their texts are not marked used.
                    If rowTexts.Count < 7 Then Continue For
                    Dim steel As New SteelInfor()
                    ' Every bar read from a text table gets block "TH.99". The first cell is SH,
                    ' and the last six cells, read right to left, are TL, DT, SLA, SL1, DAI and
                    ' DK. Example with exactly seven cells: [SH, DK, DAI, SL1, SLA, DT, TL].
                    ' Longer rows have extra cells between SH and DK, which hold the segment
                    ' lengths used below.
                    steel.Block = "TH.99"
                    steel.SH = rowTexts(0).TextString
                    steel.TL = rowTexts(rowTexts.Count - 1).TextString
                    steel.DT = rowTexts(rowTexts.Count - 2).TextString
                    steel.SLA = rowTexts(rowTexts.Count - 3).TextString
                    steel.SL1 = rowTexts(rowTexts.Count - 4).TextString
                    steel.DAI = rowTexts(rowTexts.Count - 5).TextString
                    steel.DK = rowTexts(rowTexts.Count - 6).TextString
                    ' The shape sketch is the first curve that is wider than 0.1, has its midpoint
                    ' within one text height of the row, and has its midpoint X within 35% of its
                    ' own width of the point halfway between the SH and DK cells. Example: SH at X
                    ' 0 and DK at X 100 put the target at X 50, so a curve 40 wide needs its
                    ' midpoint between X 36 and 64.
                    Dim shapeCurve = lineCurves.FirstOrDefault(Function(x) Global.vallavan.Tao_Thep.DBObjectCollectionExtensions.Width(x) > 0.1 AndAlso
                        Maths.Inside(x.MiddleCenter().Y, txt.MiddleCenter().Y - txt.Height, txt.MiddleCenter().Y + txt.Height) AndAlso
                        Maths.Eq(x.MiddleCenter().X, 0.5 * (rowTexts(0).MiddleCenter().X + rowTexts(rowTexts.Count - 6).MiddleCenter().X), 0.35 * Global.vallavan.Tao_Thep.DBObjectCollectionExtensions.Width(x)))
                    If shapeCurve IsNot Nothing Then
                        ' Before the shape tests, vertices closer together than 0.1% of the
                        ' curve's length are merged. For a 500-long curve that means points within
                        ' 0.5.
                        Dim coords As Point3dCollection = Point3dCollectionExtensions.RemoveDuplicate(Curves.Coordinates(shapeCurve), 0.001 * Curves.Length(shapeCurve))
                        ' The shape tests run in a fixed order. A match with IsTH2 or IsTH6 leaves
                        ' the segment fields as read. Otherwise the first match among TH18, TH9
                        ' and TH14 (TH14 only when TH21 does not match) decides which middle cells
                        ' become segment lengths. Each case also requires a minimum number of
                        ' cells in the row.
                        If Not (Global.vallavan.Shop_Thep_Dam.AnalyzerLayers.IsTH2(steel, shapeCurve, coords, True) OrElse
                                Global.vallavan.Shop_Thep_Dam.AnalyzerLayers.IsTH6(steel, shapeCurve, coords, False)) Then
                            If Global.vallavan.Shop_Thep_Dam.AnalyzerLayers.IsTH18(steel, shapeCurve, coords, False) Then
                                ' TH18 takes L1 from cell 1 and sets L2 to DAI minus L1. Example:
                                ' DAI 3000 and L1 1200 give L2 "1800". At least nine cells are
                                ' needed so that cell 1 is a segment and not DK.
                                If rowTexts.Count >= 9 Then
                                    steel.L1 = rowTexts(1).TextString
                                    steel.L2 = CStr(Maths.CInt(steel.DAI, 0) - Maths.CInt(steel.L1, 0))
                                End If
                            ElseIf Global.vallavan.Shop_Thep_Dam.AnalyzerLayers.IsTH9(steel, shapeCurve, coords, False) Then
                                ' TH9 reads L1, L2 and L3 directly from cells 1 to 3, which
                                ' requires at least ten cells.
                                If rowTexts.Count >= 10 Then
                                    steel.L1 = rowTexts(1).TextString
                                    steel.L3 = rowTexts(3).TextString
                                    steel.L2 = rowTexts(2).TextString
                                End If
                            ElseIf Not Global.vallavan.Shop_Thep_Dam.AnalyzerLayers.IsTH21(steel, shapeCurve, coords, False) AndAlso
                                   Global.vallavan.Shop_Thep_Dam.AnalyzerLayers.IsTH14(steel, shapeCurve, coords, False) Then
                                If rowTexts.Count >= 10 Then
                                    ' TH14 reads three cells and ranks them by size. The smallest
                                    ' becomes M, the largest becomes L2, and L1 is the remaining
                                    ' one, computed as the sum minus the smallest and the largest.
                                    ' Example: cells 200, 1500 and 300 give M 200, L2 1500 and L1
                                    ' 300.
                                    steel.M = CStr(Maths.Min(New Double() {Maths.CInt(rowTexts(1).TextString, 0), Maths.CInt(rowTexts(2).TextString, 0), Maths.CInt(rowTexts(3).TextString, 0)}))
                                    steel.L2 = CStr(Maths.Max(New Double() {Maths.CInt(rowTexts(1).TextString, 0), Maths.CInt(rowTexts(2).TextString, 0), Maths.CInt(rowTexts(3).TextString, 0)}))
                                    steel.L1 = CStr(Maths.CInt(rowTexts(1).TextString, 0) + Maths.CInt(rowTexts(2).TextString, 0) + Maths.CInt(rowTexts(3).TextString, 0) - Maths.CInt(steel.M, 0) - Maths.CInt(steel.L2, 0))
                                End If
                            End If
                        End If
                    End If
                    ' Each accepted row becomes a bar even when no shape curve was found; in that
                    ' case only the cell-based fields are set.
                    textCk.Steels.Add(steel)
                    ' The row's texts are marked used so that later texts in the same row don't
                    ' start a duplicate row.
                    usedTexts.AddRange(rowTexts)
                Next
                If textCk.Steels.Count > 0 Then
                    cks.Add(textCk)
                    ' Same derivation as for leftover blocks: the count is the first bar's SLA
                    ' divided by its SL1, each falling back to 1.
                    textCk.SoluongCK = CStr(Maths.CInt(textCk.Steels(0).SLA, 1) / Maths.CInt(textCk.Steels(0).SL1, 1))
                End If
            End If
            EDs.Princ("Danh sach cau kien: " & vbLf & "-------------------" & vbLf, "")
            tr.Commit()
        End Using
        Return cks
    End Function

#End Region

#Region "GARNOVO Bridge VALLAVAN"
    ''' <summary>
    ''' Fills the mapping palette with two tag lists. One holds the attribute tags on a picked
    ''' source block reference. The other holds the non-constant attribute definition tags of a
    ''' picked target block. The source stays highlighted while the target is picked. The second
    ''' transaction removes the highlight before checking the target pick, so cancelling the second
    ''' prompt still clears it.
    ''' </summary>
    <CommandMethod("GARNOVO_PICK_VALLAVAN", CommandFlags.Redraw)>
    Public Shared Sub cmd_GARNOVOPickBlock()
        Dim ed As Editor = EDs.ED()
        Dim acDb As Database = HostApplicationServices.WorkingDatabase

        ' ========== BƯỚC 1: Pick block nguồn ==========
        Dim peo1 As New PromptEntityOptions(vbCrLf & "Chọn block thép NGUỒN: ")
        peo1.SetRejectMessage("Chỉ chọn block INSERT!")
        peo1.AddAllowedClass(GetType(BlockReference), False)
        Dim per1 As PromptEntityResult = ed.GetEntity(peo1)
        ' Cancelling the first pick returns before anything is highlighted.
        If per1.Status <> PromptStatus.OK Then Return

        ' Highlight block nguồn
        Using acTran As Transaction = acDb.TransactionManager.StartTransaction()
            Dim ent As Entity = TryCast(acTran.GetObject(per1.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
            ' Highlight only changes the display. The short transaction reads the entity and is
            ' committed without changes.
            If ent IsNot Nothing Then ent.Highlight()
            acTran.Commit()
        End Using

        ' ========== BƯỚC 2: Pick block đích ==========
        Dim peo2 As New PromptEntityOptions(vbCrLf & "Chọn block thép ĐÍCH (vallaVan): ")
        peo2.SetRejectMessage("Chỉ chọn block INSERT!")
        peo2.AddAllowedClass(GetType(BlockReference), False)
        Dim per2 As PromptEntityResult = ed.GetEntity(peo2)

        ' ========== Thu thập dữ liệu ==========
        Dim sourceName As String = ""
        Dim targetName As String = ""
        Dim sourceAtts As New List(Of String)
        Dim targetDefs As New List(Of String)

        ' Thu thập source attributes
        Using acTran As Transaction = acDb.TransactionManager.StartTransaction()
            Dim ent As Entity = TryCast(acTran.GetObject(per1.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
            If ent IsNot Nothing Then ent.Unhighlight()

            If per2.Status <> PromptStatus.OK Then
                acTran.Commit()
                Return
            End If

            Dim bRef1 As BlockReference = TryCast(ent, BlockReference)
            Dim bRef2 As BlockReference = TryCast(acTran.GetObject(per2.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockReference)

            ' If either cast fails, the command ends without pushing anything to the palette.
            If bRef1 Is Nothing OrElse bRef2 Is Nothing Then
                acTran.Commit()
                Return
            End If

            sourceName = bRef1.RealName()
            targetName = bRef2.RealName()

            ' Source attributes
            For Each attId As ObjectId In bRef1.AttributeCollection
                ' Source tags come from the attribute references on this insert, so only
                ' attributes attached to it are listed, in the insert's order.
                Dim attRef As AttributeReference = TryCast(acTran.GetObject(attId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), AttributeReference)
                If attRef IsNot Nothing Then
                    sourceAtts.Add(attRef.Tag)
                End If
            Next

            ' Target attributes (định nghĩa trong block đích)
            Dim tblId As ObjectId = If(bRef2.IsDynamicBlock,
                bRef2.DynamicBlockTableRecord, bRef2.BlockTableRecord)
            ' For a dynamic block the tags come from the dynamic block's base definition, not from
            ' the anonymous record a single insert may point to. Definition order is kept until
            ' SortDstTags reorders the list.
            Dim btr As BlockTableRecord = TryCast(acTran.GetObject(tblId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockTableRecord)
            If btr IsNot Nothing Then
                For Each entId As ObjectId In btr
                    ' Each entity is read inside its own Try, so an object that fails to open is
                    ' skipped instead of ending the loop.
                    Try
                        Dim ad As AttributeDefinition = TryCast(acTran.GetObject(entId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), AttributeDefinition)
                        ' Constant definitions are left out because they produce no attribute
                        ' reference on inserts, so they cannot be mapping targets.
                        If ad IsNot Nothing AndAlso Not ad.Constant Then
                            targetDefs.Add(ad.Tag)
                        End If
                    Catch
                    End Try
                Next
            End If

            acTran.Commit()
        End Using

        ' Sort theo biến đại diện
        targetDefs = cmdReadSTables.SortDstTags(targetDefs)

        ' Push data vào palette mapping UI
        If GarnovoSxcadPaletteWPF.CurrentInstance IsNot Nothing Then
            ' RefreshMappingUI receives both block names and both lists. The command produces no
            ' other output, so when CurrentInstance is Nothing the collected data is discarded.
            GarnovoSxcadPaletteWPF.CurrentInstance.RefreshMappingUI(
                sourceName, targetName, sourceAtts, targetDefs)
        End If
    End Sub
#End Region

#Region "Bảng tra cứu block thép"
    ''' <summary>
    ''' Restores the lookup file from the embedded btk resource. The existing file is deleted, the
    ''' resource text is written to cmdReadSTables.assemblypath, and InitDics reloads it. Any
    ''' entries previously saved from AsBTK or AsATKT are lost.
    ''' </summary>
    <CommandMethod("ResetBTK", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub cmd_ResetBTK()
        If File.Exists(CStr(cmdReadSTables.assemblypath)) Then
            File.Delete(CStr(cmdReadSTables.assemblypath))
            cmdReadSTables.InitDics()
        End If
        File.WriteAllText(cmdReadSTables.assemblypath, My.Resources.btk)
        cmdReadSTables.InitDics()
    End Sub

    ''' <summary>
    ''' Has no CommandMethod attribute, so it is reachable only from code. It builds pairs from two
    ''' text selections: the second selection holds the values, and the first holds the keys placed
    ''' above them. The pairs are echoed and copied to the clipboard; cmdReadSTables.dics and the
    ''' lookup file are not changed.
    ''' </summary>
    Public Shared Sub cmd_AsBTK_byText()
        EDs.WriteLine("Chọn 2 Text để tạo bảng tra cứu Block thép. Text đầu tiên là tên Block thép, Text thứ hai là tên Block thép thay thế. Vui lòng chọn đúng thứ tự!", "")
        Dim ids1 = EDs.ED().Select(0, "TEXT")
        If ids1.Count = 0 Then Return
        Dim ids2 = EDs.ED().Select(0, "TEXT")
        If ids2.Count = 0 Then Return
        Dim lines As New List(Of String)
        Using Curs.Start(Nothing)
            Dim texts1 = Global.vallavan.Shop_Thep_Dam.GroupObjects.Clone(Of DBText)(ids1, Nothing)
            Dim texts2 = Global.vallavan.Shop_Thep_Dam.GroupObjects.Clone(Of DBText)(ids2, Nothing)
            For Each txt2 In texts2
                Dim value As String = txt2.TextString
                ' A value text's key is the first text from the first selection that meets two
                ' conditions. Its centre X lies within the value text's bounds widened by two text
                ' heights on each side, and its centre Y is more than one text height above the
                ' value's. Example: a 2.5-high value text spanning X 100 to 140 at Y 50 accepts
                ' key centres with X from 95 to 145 and Y above 52.5.
                Dim txt1 = texts1.FirstOrDefault(Function(x) Maths.Inside(x.MiddleCenter().X, txt2.Bounds.Value.MinPoint.X - 2 * txt2.Height, txt2.Bounds.Value.MaxPoint.X + 2 * txt2.Height) AndAlso
                                                     x.MiddleCenter().Y > txt2.MiddleCenter().Y + txt2.Height)
                If txt1 Is Nothing Then Continue For
                Dim key As String = txt1.TextString
                ' Pairs with an empty key or an empty value are dropped.
                If Not String.IsNullOrEmpty(value) AndAlso Not String.IsNullOrEmpty(key) Then ListExtensions.Add(lines, key, value)
            Next
            EDs.WriteLine("Data da duoc copy vao clipboard!", "")
            EDs.WriteLine(String.Join(vbLf, lines), "")
            ' Clipboard.SetText replaces the clipboard contents with the pairs joined by line
            ' feeds.
            System.Windows.Clipboard.SetText(String.Join(vbLf, lines))
        End Using
    End Sub

    ''' <summary>
    ''' Repeatedly pairs a source attribute with a destination attribute, both picked inside blocks,
    ''' and maps "sourceBlockName_sourceTag" to the destination tag. Each pair goes into
    ''' cmdReadSTables.dics at once, replacing any existing key, and is listed for the clipboard.
    ''' Cancelling either pick ends the loop. Pairs already made stay in memory, but only SaveBTK
    ''' writes them to the lookup file.
    ''' </summary>
    <CommandMethod("AsATKT", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub cmd_As_Att_BTK_byText()
        EDs.WriteLine("Chọn 2 Attribute để tạo bảng tra cứu Block thép. Text đầu tiên là tên Block thép, Text thứ hai là tên Block thép thay thế. Vui lòng chọn đúng thứ tự!", "")
        Dim lines As New List(Of String)
        Dim picking As Boolean = True
        Do While picking
            Dim srcRes As PromptNestedEntityResult = EDs.ED().GetNestedEntity(vbCrLf & "Chọn att nguồn")
            If srcRes.Status <> PromptStatus.OK Then Exit Do
            Dim dstRes As PromptNestedEntityResult = EDs.ED().GetNestedEntity(vbCrLf & "Chọn att đích")
            If dstRes.Status <> PromptStatus.OK Then Exit Do
            Using tr As Transaction = Curs.Start(Nothing)
                ' DirectCast requires each picked nested entity to be an AttributeReference owned
                ' by a BlockReference. RealName supplies the block name used in the key.
                Dim srcAtt = DirectCast(tr.GetObject(srcRes.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), AttributeReference)
                Dim dstAtt = DirectCast(tr.GetObject(dstRes.ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), AttributeReference)
                Dim srcBlock = DirectCast(tr.GetObject(srcAtt.OwnerId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockReference)
                Dim dstBlock = DirectCast(tr.GetObject(dstAtt.OwnerId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockReference)
                Dim srcTag As String = srcAtt.Tag
                Dim dstTag As String = dstAtt.Tag
                If Not String.IsNullOrEmpty(srcTag) AndAlso Not String.IsNullOrEmpty(dstTag) Then
                    ' Example: tag "L1" on a block named "TH.05", mapped to tag "A", stores the
                    ' key "TH.05_L1" with the value "A".
                    ListExtensions.Add(lines, srcBlock.RealName() & "_" & srcTag, dstTag)
                    EDs.WriteLine(srcBlock.RealName() & "_" & srcTag & " => " & dstTag, "")
                    If Not cmdReadSTables.dics.ContainsKey(srcBlock.RealName() & "_" & srcTag) Then
                        cmdReadSTables.dics.Add(srcBlock.RealName() & "_" & srcTag, dstTag)
                    Else
                        cmdReadSTables.dics(srcBlock.RealName() & "_" & srcTag) = dstTag
                    End If
                End If
            End Using
        Loop
        EDs.WriteLine("Data da duoc copy vao clipboard!", "")
        EDs.WriteLine(String.Join(vbLf, lines), "")
        System.Windows.Clipboard.SetText(String.Join(vbLf, lines))
    End Sub

    ''' <summary>
    ''' Maps one block name to another in the lookup dictionary, using two picked inserts, and saves
    ''' at once. The destination is re-picked until its name differs from the source's. Cancelling
    ''' any pick returns without changes. If the source is already a key, the user must answer Yes
    ''' before the old mapping and its tag entries are replaced.
    ''' </summary>
    <CommandMethod("AsBTK", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub cmd_AsBTK()
        Dim srcId As ObjectId = cmdReadSTables.SelectSingle(EDs.ED(), 0, "INSERT")
        If srcId = ObjectId.Null Then Return
        Dim dstId As ObjectId = cmdReadSTables.SelectSingle(EDs.ED(), 0, "INSERT")
        If dstId = ObjectId.Null Then Return
        ' Clone of a single id is used only to read the block's effective name through RealName.
        Dim srcName As String = Global.vallavan.Shop_Thep_Dam.GroupObjects.Clone(Of BlockReference)(srcId).RealName()
        Dim dstName As String = Global.vallavan.Shop_Thep_Dam.GroupObjects.Clone(Of BlockReference)(dstId).RealName()
        While srcName = dstName
            Dim msg As String = "Trùng tên Block " & srcName & ". Vui lòng chọn block khác!"
            MsgBox(msg, MsgBoxStyle.ApplicationModal)
            dstId = cmdReadSTables.SelectSingle(EDs.ED(), 0, "INSERT")
            If dstId = ObjectId.Null Then Return
            dstName = Global.vallavan.Shop_Thep_Dam.GroupObjects.Clone(Of BlockReference)(dstId).RealName()
        End While
        If cmdReadSTables.dics.ContainsKey(srcName) Then
            Dim question As String = "Block " & srcName & " đã có trong bảng tra cứu. Bạn có muốn thay thế không?"
            If MsgBox(question, MsgBoxStyle.YesNoCancel) <> MsgBoxResult.Yes Then Return
            cmdReadSTables.dics.Remove(srcName)
            Dim oldKeys As New List(Of String)
            ' Block mẫu khác có tên bắt đầu bằng srcName_ (giá trị là block TH.) giữ nguyên cùng các tag của nó.
            Dim others = cmdReadSTables.dics.Where(Function(x) x.Key.StartsWith(srcName & "_", StringComparison.OrdinalIgnoreCase) AndAlso x.Value.StartsWith("TH.", StringComparison.OrdinalIgnoreCase)).Select(Function(x) x.Key).ToList()
            ' Keys that start with the source name plus "_" and map to a "TH." value are block
            ' mappings of other blocks. Those keys, and the tag keys that start with them, are
            ' protected from removal.
            For Each kv In cmdReadSTables.dics
                If others.Any(Function(n) kv.Key.Equals(n, StringComparison.OrdinalIgnoreCase) OrElse kv.Key.StartsWith(n & "_", StringComparison.OrdinalIgnoreCase)) Then Continue For
                ' The remaining keys of the form "sourceName_..." that also pass
                ' ThuVien_Scale.Cons are the source's old tag mappings. Example: source "TK_1"
                ' with keys "TK_1_L1"→"L1", "TK_1_A"→"TH.05" and "TK_1_A_L2"→"L2" removes only
                ' "TK_1_L1".
                If ThuVienScale.ThuVien_Scale.Cons(kv.Key, srcName) AndAlso kv.Key.Length > srcName.Length AndAlso kv.Key.StartsWith(srcName & "_", StringComparison.OrdinalIgnoreCase) Then oldKeys.Add(kv.Key)
            Next
            ' Keys are removed after the scan because removing entries from a Dictionary while
            ' enumerating it throws.
            For Each key In oldKeys
                cmdReadSTables.dics.Remove(key)
            Next
        End If
        If Not String.IsNullOrEmpty(srcName) AndAlso Not String.IsNullOrEmpty(dstName) Then
            ' Add cannot meet a duplicate key: an existing source key was either removed above or
            ' the command returned.
            cmdReadSTables.dics.Add(srcName, dstName)
            ' The new mapping is saved at once, which rewrites the whole dictionary.
            cmd_SaveBTK()
        End If
    End Sub

    ''' <summary>
    ''' Writes the in-memory dictionary to cmdReadSTables.assemblypath as two lines per entry, key
    ''' then value, skipping entries with an empty key or value. Example: "TK_1"→"TH.05" becomes the
    ''' line "TK_1" followed by the line "TH.05". If the file is missing, it is first seeded from
    ''' the btk resource and InitDics runs before the dictionary is written.
    ''' </summary>
    <CommandMethod("SaveBTK", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub cmd_SaveBTK()
        If Not File.Exists(CStr(cmdReadSTables.assemblypath)) Then
            File.WriteAllText(cmdReadSTables.assemblypath, My.Resources.btk)
            cmdReadSTables.InitDics()
        End If
        Dim lines As New List(Of String)
        For Each kv In cmdReadSTables.dics
            If Not String.IsNullOrEmpty(kv.Key) AndAlso Not String.IsNullOrEmpty(kv.Value) Then
                lines.Add(kv.Key)
                lines.Add(kv.Value)
            End If
        Next
        ' WriteAllLines overwrites the file, so it ends up holding only the dictionary's non-empty
        ' entries.
        File.WriteAllLines(CStr(cmdReadSTables.assemblypath), lines)
    End Sub
#End Region

#Region "Vẽ bảng tra cứu block thép"
    <CommandMethod("VESHOP_BTK_VALLAVAN", CommandFlags.Redraw)>
    Public Shared Sub cmd_VeShopThepTuBTK()
        ' The shop drawing scale comes from GarnovoSxcadPaletteWPF.TyLeShop, which is read through
        ' the type name.
        VeShopThepBTK.VeShopThepTuBTK(GarnovoSxcadPaletteWPF.TyLeShop)
    End Sub
#End Region

#Region "DimcotThuong"
    ''' <summary>
    ''' Has no CommandMethod attribute and takes the dimension text height as Htext. Selected blocks
    ''' are grouped by distance. Each group is dimensioned along its nearest axis line in each
    ''' direction, using the block positions projected onto those axes plus the axes' intersection.
    ''' At least one block must be selected, because the averages below need a non-empty list.
    ''' </summary>
    Public Shared Sub cmd_dimcot_vb(Htext As Integer)
        Dim ed = EDs.ED()
        Dim plans As List(Of Plan) = ed.GetPlans(Nothing)
        Dim ids = ed.Select(0, "*INSERT,LINE")
        Dim collections = Global.vallavan.MIVELIA_Clone.MIVELIA.Clone(Of Entity)(ids, Nothing)
        ' Axis lines are line-type entities whose layer matches "TRUC". Blocks are picked out by
        ' their type name.
        Dim truclines = collections.Where(Function(x) x.GetType.Name.Any("line") AndAlso x.Layer.Any("TRUC")).ToList.ToList(Of Curve)(Nothing)
        Dim blocks = collections.Where(Function(x) x.GetType.Name.Any("blockre")).ToList.ToList(Of BlockReference)(Nothing)
        Dim blocksSorted As List(Of BlockReference) = blocks.OrderBy(Function(x) x.Position.X).ThenBy(Function(x) x.Position.Y).ToList
        Dim alltextExts As New Extents3d()
        For Each bl In blocksSorted : alltextExts.AddExtents(bl.Bounds.Value) : Next
        ' Without axis lines, two lines are built from the combined extents of all blocks: the
        ' bottom edge and the left edge.
        If truclines.Count = 0 Then
            truclines.Add(New Line(alltextExts.MinPoint, alltextExts.MinPoint.Move(alltextExts.Width, 0, 0)))
            truclines.Add(New Line(alltextExts.MinPoint, alltextExts.MinPoint.Move(0, alltextExts.Height, 0)))
        End If
        Dim truPosX_Cth As Curve = Nothing
        If truclines.Count = 1 Then
            truPosX_Cth = truclines(0).Clone
            truPosX_Cth.TransformBy(Matrix3d.Rotation(-Math.PI / 2, Vector3d.ZAxis, truPosX_Cth.MidPoint))
        End If
        ' Curves whose bounding box is under 10 units wide (near-vertical ones) go to TrulinesX,
        ' and all others to TrulinesY. Either list gets a line from the block extents when empty.
        ' The horizontal fallback line above is wide, so it lands in TrulinesY; the vertical one
        ' lands in TrulinesX.
        Dim TrulinesX As List(Of Curve) = truclines.Where(Function(x) x.Bounds.Value.Width < 10).ToList
        If TrulinesX.Count = 0 Then
            TrulinesX.Add(New Line(alltextExts.MinPoint, alltextExts.MinPoint.Move(alltextExts.Width, 0, 0)))
        End If
        Dim TrulinesY As List(Of Curve) = truclines.Except(TrulinesX).ToList
        If TrulinesY.Count = 0 Then
            TrulinesY.Add(New Line(alltextExts.MinPoint, alltextExts.MinPoint.Move(0, alltextExts.Height, 0)))
        End If
        Dim delta1 As Double = 0.5
        ' Htextlb is half the sum of the average block width and the average block height.
        ' Example: blocks averaging 400 by 600 give 500, so blocks within 1500 of each other
        ' (three times that) form one group.
        Dim Htextlb As Double = delta1 * (blocksSorted.Average(Function(x) x.Bounds.Value.Width) + blocksSorted.Average(Function(x) x.Bounds.Value.Height))

        Dim blocksGroup = cmdDimcotExts.GroupByDist(blocksSorted, Htextlb * 3)
        Using acTran As Transaction = Curs.Start(Nothing)
            Dim modelSpace As BlockTableRecord = TryCast(acTran.GetObject(Curs.Database.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), BlockTableRecord)
            For Each blockblock In blocksGroup
                Dim extofblock As New Extents3d()
                For Each bl In blockblock : extofblock.AddExtents(bl.Bounds.Value) : Next
                Dim middlepoint = extofblock.MiddleCenter
                ' Each group uses the curve from each list that is closest to the centre of the
                ' group's combined extents.
                Dim linex = TrulinesX.OrderBy(Function(x) x.MinDist(middlepoint, False)).FirstOrDefault
                Dim liney = TrulinesY.OrderBy(Function(x) x.MinDist(middlepoint, False)).FirstOrDefault
                ' The two axes are intersected with a tolerance of 1000. When they meet, that
                ' point is added to both lists of projected points.
                Dim pointsx As Point3dCollection = linex.IntersectWithTol(liney, 1000)
                Dim blockPoints = blockblock.Select(Function(x) x.Position).ToList
                ' Block positions are projected onto the axis, extended if needed (the True
                ' argument), so each block contributes one point on the line.
                Dim poinsX = blockblock.Select(Function(x) linex.GetClosestPointTo(x.Position, True)).ToList
                If pointsx.Count > 0 Then poinsX.Add(pointsx(0))
                Dim dims = cmdDimcotExts.SplitDimensionBotRight(poinsX, linex, blockPoints, Htext, 1)
                ' Each dimension set is written to the database inside the open transaction, which
                ' is committed once after all groups.
                dims.ToDatabase(-1)
                Dim poinsY = blockblock.Select(Function(x) liney.GetClosestPointTo(x.Position, True)).ToList
                If pointsx.Count > 0 Then poinsY.Add(pointsx(0))
                dims = cmdDimcotExts.SplitDimensionBotRight(poinsY, liney, blockPoints, Htext, 1)
                dims.ToDatabase(-1)
            Next
            acTran.Commit()
        End Using
    End Sub
#End Region

#Region "VGMPalette"
    <CommandMethod("VGM_VALLAVAN")>
    Public Shared Sub Show_MBGM_PaletteSet()
        ' The two WPF controls are created before the palette set, so they already exist when
        ' MBGMPaletteSet is constructed. Later runs reuse all three and only show the palette.
        If _TaoGMWPF Is Nothing Then _TaoGMWPF = New TaoGMWPF
        If _EditGMWPF Is Nothing Then _EditGMWPF = New EditGMWPF
        If _MBGMPaletteSet Is Nothing Then _MBGMPaletteSet = New MBGMPaletteSet()
        _MBGMPaletteSet.Visible = True


    End Sub

#End Region

#Region "Delete3d Make 3d MBGM"
    ''' <summary>
    ''' Deletes every 3D solid and line-type entity in the drawing whose XData is registered under
    ''' one of the listed application names. The -3 and 1001 pair is the XData filter code followed
    ''' by the application-name code. MBMBDel3d uses the same filter, so both commands remove the
    ''' same objects.
    ''' </summary>
    <CommandMethod("MBGMDel3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub Del3d_MBGM_Solid()
        Dim ed As Editor = Curs.Editor()
        Dim ids = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.PRC.3DSOLID,MIVELIA.PRC.3DLINE")
        If ids.Count = 0 Then Return
        Using Curs.Document.LockDocument
            ids.Delete
        End Using
    End Sub
    ''' <summary>
    ''' Builds 3D from the selected dimension and line entities carrying the listed GM XData, then
    ''' moves the new objects by story. EntLast is captured just before DrawGM3d, marking the last
    ''' entity that existed before drawing. It is passed to MoveByStories together with the
    ''' selection's centre. AutoCAD runtime exceptions are caught and dropped without a message.
    ''' </summary>
    <CommandMethod("MBGMMake3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub PRCMakeMBGM3d()
        Dim ed As Editor = Curs.Editor()
        Dim ids = ed.Select(0, "*dim*,*line", -3, 1001, String.Join(",", "MIVELIA.MBD.GM", "MIVELIA.MBD.GM.MIA", "MIVELIA.MBD.GM.MIA1"))
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        ' Returns only when a story list exists and is empty; a Nothing result continues to the
        ' drawing branch.
        Dim stories = Lay_Danh_sach_Tang(True, True)
        If Not stories Is Nothing AndAlso stories.Count = 0 Then
            Return
        Else
            Using Curs.Document.LockDocument
                Try
                    Dim avresult As ResultBuffer = Nothing
                    Dim extents = ids.GetExtents
                    Dim pointstart = extents.MiddleCenter
                    Dim acb = StoryManages.FindStoryBlock(Curs.Database, pointstart, avresult)
                    Dim entlast = Autodesk.AutoCAD.Internal.Utils.EntLast()
                    createGM3D.DrawGM3d(ids, True)
                    MBDve3D.MoveByStories(ed, stories, pointstart, entlast, True, True, False, Nothing)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try

            End Using
        End If


    End Sub

#End Region

#Region "VetamdanPalette"
    <CommandMethod("VTD_VALLAVAN")>
    Public Shared Sub VeTamDan_VALLAVAN_cmd()
        ' The palette set is created once and reused. Activate(0) brings its first tab forward on
        ' every run.
        If _VeTamDanPaletteSet Is Nothing Then _VeTamDanPaletteSet = New VeTamDanPaletteSet()
        _VeTamDanPaletteSet.Visible = True
        _VeTamDanPaletteSet.Activate(0)

    End Sub
#End Region

#Region "MBD"
    ''' <summary>
    ''' Has no CommandMethod attribute. Prints the intersection of the first two selected curves,
    ''' computed on both operands without extending them. Any selections beyond the first two are
    ''' ignored.
    ''' </summary>
    Public Shared Sub CheckIntersects()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database
        Dim ids = ed.Select(0, "*LINE")
        If ids.Count > 1 Then
            Using tr = db.TransactionManager.StartTransaction()
                Dim c1 = TryCast(tr.GetObject(ids(0), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Curve)
                Dim c2 = TryCast(tr.GetObject(ids(1), Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Curve)

                EDs.Princ("c1xc2=" & c1.IntersectP(c2, Intersect.OnBothOperands), "")
                tr.Commit()
            End Using
        End If
    End Sub
    ''' <summary>
    ''' Has no CommandMethod attribute. Passes all selected dimensions to MCRApply.MCR_apply.
    ''' </summary>
    Public Shared Sub MDA_Apply()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database
        Dim ids = ed.Select(0, "*DIMENSION")
        If ids.Count > 0 Then MCRApply.MCR_apply(ids.ToCollection, True)
    End Sub
    <CommandMethod("MBD_VALLAVAN")>
    Public Shared Sub MBD_VALLAVAN()
        If t1palette Is Nothing Then t1palette = New BKMPalette()
        t1palette.Visible = True
        ' Activate(1) shows the tab at index 1 of the shared BKMPalette.
        t1palette.Activate(1)

    End Sub
    <CommandMethod("VTS_VALLAVAN")>
    Public Shared Sub VTS_VALLAVAN()
        If t1palette Is Nothing Then t1palette = New BKMPalette()
        t1palette.Visible = True
        ' Tab index 4 of the same palette is opened by VTS_VALLAVAN, VTS1 and VTS2_VALLAVAN.
        t1palette.Activate(4)
    End Sub

    <CommandMethod("VTS1")>
    Public Shared Sub VTS1_VALLAVAN()
        If t1palette Is Nothing Then t1palette = New BKMPalette()
        t1palette.Visible = True
        t1palette.Activate(4)
    End Sub
    <CommandMethod("VTS2_VALLAVAN")>
    Public Shared Sub VTS2_VALLAVAN()
        If t1palette Is Nothing Then t1palette = New BKMPalette()
        t1palette.Visible = True
        t1palette.Activate(4)
    End Sub

    <CommandMethod("TKD_VALLAVAN")>
    Public Shared Sub TKD_VALLAVAN()
        ' Runs TongHopDam only when Kiem_Tra_Ban_Quyen99 returns True. Otherwise the Active_main
        ' dialog is shown modally and the command ends, so the summary needs another run.
        Dim acc As New Active_main
        If Not acc.Kiem_Tra_Ban_Quyen99 Then
            acadApp.ShowModalDialog(acc)
        Else
            TongHopDams.TongHopDam()
        End If

    End Sub
    <CommandMethod("TKS_VALLAVAN")>
    Public Shared Sub TKTS_VALLAVAN()
        Dim acc As New Active_main
        If Not acc.Kiem_Tra_Ban_Quyen99 Then
            acadApp.ShowModalDialog(acc)
        Else
            ' The component name and count come from the shared taodamwpf text boxes. A table is
            ' drawn only when the summary returns at least one component.
            Dim ck = TongHopBlockSteels.TongHopThanhThep(taodamwpf.TenCK.Text, taodamwpf.SoluongCK.Text)
            If ck.Any Then
                TongHopBlockSteels.DrawTable(ck)
            End If
        End If

    End Sub
#End Region

#Region "Delete3d Make 3d MBD Cách chuẩn"
    ''' <summary>
    ''' Same pattern as MBGMDel3d, using the BeamInfor XData application names.
    ''' </summary>
    <CommandMethod("MBDDel3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub MBDDel3dSolid()
        Dim ed As Editor = Curs.Editor()
        Dim ids = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.BeamInfor.3DSOLID,MIVELIA.MBD.BeamInfor.3DLINE,MIVELIA.MBD.BeamInfor.3DLINE,MIVELIA.MBD.BeamInfor.3DLINE")
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        Using Curs.Document.LockDocument
            ids.Delete
        End Using
    End Sub
    <CommandMethod("MBDMake3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub MBD_PRCMake3d()
        Dim ed As Editor = Curs.Editor()
        ' Uses only dimension and line-type entities carrying the listed BEA XData. Follows the
        ' MBGM flow but passes False for the first two MoveByStories flags and reports any
        ' exception on the command line.
        Dim ids = ed.Select(0, "*dim*,*line", -3, 1001, String.Join(",", "MIVELIA.MBD.BEA", "MIVELIA.MBD.BEA.MIA"))
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        Dim stories = Lay_Danh_sach_Tang(False, False)
        ' Stops with a message only when IsNN(stories) holds and the list is empty; a Nothing list
        ' goes on to drawing.
        If Global.vallavan.sxBasic.VbLanguageExts.IsNN(stories) AndAlso stories.Count = 0 Then
            ed.WriteMessage(vbLf & "Không có tầng nào trong mô hình. Vui lòng tạo tầng trước khi tạo 3D.")
            Return
        Else

            Using Curs.Document.LockDocument
                Try
                    Dim avresult As ResultBuffer = Nothing
                    Dim extents = ids.GetExtents
                    Dim pointstart = extents.MiddleCenter
                    Dim acb = StoryManages.FindStoryBlock(Curs.Database, pointstart, avresult)

                    Dim entlast = Autodesk.AutoCAD.Internal.Utils.EntLast()
                    MBDve3D.DrawMBD3d(ids, True)
                    MBDve3D.MoveByStories(ed, stories, pointstart, entlast, False, False, False, Nothing)
                Catch ex As System.Exception
                    EDs.WriteLine(ex, "")
                End Try


            End Using
        End If


    End Sub
#End Region

#Region "Delete3d Make 3d MBS"
    ''' <summary>
    ''' Instance method. Filters on the same BeamInfor application names as MBDDel3d, so it deletes
    ''' the same objects.
    ''' </summary>
    <CommandMethod("MBSDel3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Sub MBSDel3dSolid()
        Dim ed As Editor = Curs.Editor()
        Dim ids = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.BeamInfor.3DSOLID,MIVELIA.MBD.BeamInfor.3DLINE")
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        Using Curs.Document.LockDocument
            ids.Delete
        End Using

    End Sub
    ''' <summary>
    ''' Draws 3D from selected texts tagged with MIVELIA.CDS.FLO. Unlike the other Make3d commands,
    ''' it neither locks the document here nor moves results by story.
    ''' </summary>
    <CommandMethod("MBSMake3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Sub MBS_PRCMake3d()
        Dim ed As Editor = Curs.Editor()
        Dim ids = ed.Select(0, "TEXT", -3, 1001, "MIVELIA.CDS.FLO")
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        MBSve3D.DrawMBS3d(ids, True)

    End Sub
#End Region

#Region "Delete3d Make 3d MBC"
    <CommandMethod("XTL_VALLAVAN")>
    Public Shared Sub Tong_Hop_Khoi_luong_cotdamsan()
        ' Both summary palettes are created on first use; later runs only make them visible again.
        If thcds1palette Is Nothing Then thcds1palette = New THKLCDSPalette()
        thcds1palette.Visible = True

    End Sub
    <CommandMethod("LKD_VALLAVAN")>
    Public Shared Sub Tong_Hop_Khoi_luong_dam()
        If thdampalette Is Nothing Then thdampalette = New THKLDAMPalette()
        thdampalette.Visible = True
    End Sub
    <CommandMethod("MBCDel3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub MBCDel3dSolid()
        Dim ed As Editor = Curs.Editor()
        Dim ids = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.ColumnInfor.3DSOLID,MIVELIA.MBD.ColumnInfor.3DLINE")
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        Using Curs.Document.LockDocument
            ids.Delete
        End Using
    End Sub
    ''' <summary>
    ''' Uses every column returned by MBCve3D.GetAll instead of a selection. The centre of those
    ''' columns' extents is the start point passed to MoveByStories, as in MBDMake3d.
    ''' </summary>
    <CommandMethod("MBCMake3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub MBC_PRCMake3d()
        Dim ed As Editor = Curs.Editor()
        Dim columns = MBCve3D.GetAll
        If columns Is Nothing OrElse columns.Count = 0 Then Return
        Dim stories = Lay_Danh_sach_Tang(False, False)
        If Global.vallavan.sxBasic.VbLanguageExts.IsNN(stories) AndAlso stories.Count = 0 Then
            ed.WriteMessage(vbLf & "Không có tầng nào trong mô hình. Vui lòng tạo tầng trước khi tạo 3D.")
            Return
        Else

            Using Curs.Document.LockDocument
                Try
                    Dim avresult As ResultBuffer = Nothing
                    Dim pointstart = columns.Select(Function(c) c.ObjectId).ToList.GetExtents.MiddleCenter
                    Dim acb = StoryManages.FindStoryBlock(Curs.Database, pointstart, avresult)
                    Dim entlast = Autodesk.AutoCAD.Internal.Utils.EntLast()
                    MBCve3D.DrawMBC3d(columns, True)
                    MBDve3D.MoveByStories(ed, stories, pointstart, entlast, False, False, False, Nothing)
                Catch ex As System.Exception
                    EDs.WriteLine(ex, "")
                End Try


            End Using
        End If
    End Sub
#End Region

#Region "Delete3d Make 3d MBM and MBM"
    <CommandMethod("MBB_VALLAVAN")>
    Public Shared Sub Show_MBMB_PaletteSet()
        If _MBMBPaletteSet Is Nothing Then _MBMBPaletteSet = New MBMBPaletteSet()
        _MBMBPaletteSet.Visible = True
    End Sub

    ''' <summary>
    ''' Sends the selected dimension-type entities to MBApply1.FillConnectMB1; nothing happens when
    ''' the selection is empty.
    ''' </summary>
    <CommandMethod("F2")>
    Public Shared Sub Connect()
        Dim ed As Editor = Curs.Editor()
        Dim ids = ed.Select(0, "*dim*")
        If ids.Count = 0 Then Return
        MBApply1.FillConnectMB1(ids)
    End Sub
    <CommandMethod("MBMBDel3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub Del3d_MBMB_Solid()
        Dim ed As Editor = Curs.Editor()
        Dim ids = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.PRC.3DSOLID,MIVELIA.PRC.3DLINE")
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        Using Curs.Document.LockDocument
            ids.Delete
        End Using
    End Sub
    ''' <summary>
    ''' Same flow as MBGMMake3d, for the FOU XData names, with create3D.Draw building the 3D
    ''' objects.
    ''' </summary>
    <CommandMethod("MBMBMake3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub PRCMake3d()
        Dim ed As Editor = Curs.Editor()
        Dim ids = ed.Select(0, "*dim*,*line", -3, 1001, String.Join(",", "MIVELIA.MBD.FOU", "MIVELIA.MBD.FOU.MIA", "MIVELIA.MBD.FOU.MIA1"))
        If ids Is Nothing OrElse ids.Count = 0 Then Return
        Dim stories = Lay_Danh_sach_Tang(True, True)
        If Global.vallavan.sxBasic.VbLanguageExts.IsNN(stories) AndAlso stories.Count = 0 Then
            ed.WriteMessage(vbLf & "Không có tầng nào trong mô hình. Vui lòng tạo tầng trước khi tạo 3D.")
            Return
        Else
            Using Curs.Document.LockDocument
                Try
                    Dim avresult As ResultBuffer = Nothing
                    Dim extents = ids.GetExtents
                    Dim pointstart = extents.MiddleCenter
                    Dim acb = StoryManages.FindStoryBlock(Curs.Database, pointstart, avresult)
                    Dim entlast = Autodesk.AutoCAD.Internal.Utils.EntLast()
                    create3D.Draw(ids, True)
                    MBDve3D.MoveByStories(ed, stories, pointstart, entlast, True, True, False, Nothing)
                Catch ex As Autodesk.AutoCAD.Runtime.Exception

                End Try
            End Using
        End If

    End Sub

#End Region

#Region "Mong coc"
    ''' <summary>
    ''' Instance method that deletes 3D objects tagged with the MongCocInfor application names,
    ''' returning early when there are none.
    ''' </summary>
    <CommandMethod("MCDel3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Sub Del3d_Mong_coc_Solid()
        Dim ed As Editor = Curs.Editor()

        Dim ids = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.MongCocInfor.3DSOLID,MIVELIA.MBD.MongCocInfor.3DLINE")
        If ids.Count = 0 Then Return
        Using Curs.Document.LockDocument
            ids.Delete
        End Using


    End Sub
    ''' <summary>
    ''' Instance method that only delegates to Ve3DMongCocExts.PRCMake3d_don_thang.
    ''' </summary>
    <CommandMethod("MCMake3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Sub PRCMake3d_mong_coc_thang()
        Ve3DMongCocExts.PRCMake3d_don_thang()
    End Sub
    <CommandMethod("MDDel3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub Del3d_Mong_don_Solid()
        Dim ed As Editor = Curs.Editor()

        Dim ids = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.MongDonInfor.3DSOLID,MIVELIA.MBD.MongDonInfor.3DLINE")
        If ids.Count = 0 Then Return
        Using Curs.Document.LockDocument
            ids.Delete
        End Using


    End Sub
    ''' <summary>
    ''' Instance method that only delegates to Make3dMongThang.PRCMake3d_don_thang.
    ''' </summary>
    <CommandMethod("MDMake3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Sub PRCMake3d_don_thang()
        Make3dMongThang.PRCMake3d_don_thang()

    End Sub



#End Region

#Region "Khu thang may, tang bo"

    ''' <summary>
    ''' Deletes 3D objects tagged with the ThangBoInfor application names.
    ''' </summary>
    <CommandMethod("ThDel3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Shared Sub Del3d_thang_bo_Solid()
        Dim ed As Editor = Curs.Editor()

        Dim ids = ed.SelectAll(0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.ThangBoInfor.3DSOLID,MIVELIA.MBD.ThangBoInfor.3DLINE")
        If ids.Count = 0 Then Return
        Using Curs.Document.LockDocument
            ids.Delete
        End Using

    End Sub
    ''' <summary>
    ''' Instance method that only delegates to cmd3dThangBo.
    ''' </summary>
    <CommandMethod("ThMake3d", CommandFlags.UsePickSet Or CommandFlags.Redraw)>
    Public Sub PRCMake3d_thang_bo_thang()

        cmd3dThangBo.PRCMake3d_thang_bo_thang()
    End Sub

#End Region

#Region "BoTriGiao"
    <CommandMethod("BTG_VALLAVAN")>
    Public Shared Sub BoTri_Giao_VALLAVAN_cmd()
        ' Created once and reused; each run reopens the palette on its first tab.
        If _BoTri_GiaoPaletteSet Is Nothing Then _BoTri_GiaoPaletteSet = New BoTri_GiaoPaletteSet()
        _BoTri_GiaoPaletteSet.Visible = True
        _BoTri_GiaoPaletteSet.Activate(0)
    End Sub

#End Region

#Region "Nesting Van Khuon"

    ''' <summary>Lưu trữ bản đồ khớp nối giữa tấm MB NGUỒN và tấm ván khuôn trên SƠ ĐỒ CẮT.</summary>
    Public Class PanelMapItem
        ''' <summary>
        ''' A value of 0 means there is no source block, and NEST_FIND_VALLAVAN then compares only
        ''' against the cut-sheet centre.
        ''' </summary>
        Public Property SourceHandle As Long   ' Handle block ván khuôn gốc trên MB
        Public Property CutSheetCX As Double   ' Center X trên sơ đồ cắt
        Public Property CutSheetCY As Double   ' Center Y trên sơ đồ cắt
        ''' <summary>
        ''' Width and height are filled with a fixed 200. NEST_FIND_VALLAVAN does not read them; it
        ''' uses only the centre and the handle.
        ''' </summary>
        Public Property CutSheetW As Double
        Public Property CutSheetH As Double
    End Class
    ''' <summary>Bản đồ khớp tấm sau khi chạy NEST_VK_VALLAVAN.</summary>
    Public Shared _PanelMap As New List(Of PanelMapItem)

    ''' <summary>
    ''' Tối ưu xếp ván khuôn bằng thuật toán BLF (Bottom-Left Fill).
    ''' Quy trình: Pick blocks → Tách tấm nhỏ → BLF → Pick điểm → Vẽ sơ đồ.
    ''' </summary>
    <CommandMethod("NEST_VK_VALLAVAN")>
    Public Shared Sub NestVanKhuon_VALLAVAN()
        ' Reads the sheet size, kerf and flip options, then turns selected blocks carrying
        ' VALLAVAN_VANKHUON XData into panels. Panels matching the sheet size stay whole, and the
        ' rest are packed by NestingEngine.Pack. The layout is drawn at a picked point, and
        ' finally _PanelMap and the palette table are filled. Drawing and map use the same
        ' coordinates, so each row's centre lies on its drawn panel.
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' ===== Cấu hình mặc định =====
        Dim sheetW As Double = 2440
        ' Defaults apply when a prompt is cancelled. The prompts share one Try, so if one throws,
        ' the later values keep their defaults.
        Dim sheetH As Double = 1220
        Dim sawKerf As Double = 2.0
        Dim canFlip As Boolean = True
        Dim canReverse As Boolean = True

        ' Hỏi người dùng tham số (tùy chọn)
        Try
            Dim pr1 = ed.GetString(New PromptStringOptions("Chiều ngang tấm") With {.DefaultValue = "2440", .AllowSpaces = False})
            ' Double.TryParse sets the variable to 0 when the text does not parse, so a
            ' non-numeric answer gives 0 rather than the default.
            If pr1.Status = PromptStatus.OK Then Double.TryParse(pr1.StringResult, sheetW)
            Dim pr2 = ed.GetString(New PromptStringOptions("Chiều dọc tấm") With {.DefaultValue = "1220", .AllowSpaces = False})
            If pr2.Status = PromptStatus.OK Then Double.TryParse(pr2.StringResult, sheetH)
            Dim pr3 = ed.GetString(New PromptStringOptions("Mạch cưa") With {.DefaultValue = "2", .AllowSpaces = False})
            If pr3.Status = PromptStatus.OK Then Double.TryParse(pr3.StringResult, sawKerf)
            Dim pr4 = ed.GetString(New PromptStringOptions("Lật mặt (1/0)") With {.DefaultValue = "1", .AllowSpaces = False})
            ' Any answer other than exactly "1" turns the option off.
            If pr4.Status = PromptStatus.OK Then canFlip = (pr4.StringResult = "1")
            Dim pr5 = ed.GetString(New PromptStringOptions("Đảo chiều (1/0)") With {.DefaultValue = "1", .AllowSpaces = False})
            If pr5.Status = PromptStatus.OK Then canReverse = (pr5.StringResult = "1")
        Catch : End Try

        ' ===== Bước 1: Pick các tấm ván khuôn =====
        Dim selOpts As New PromptSelectionOptions()
        selOpts.MessageForAdding = vbLf & ">> Chọn các tấm ván khuôn (Block VK_*) cần tối ưu:"
        Dim selRes = ed.GetSelection(selOpts)
        If selRes.Status <> PromptStatus.OK Then Return

        ' ===== Bước 2: Thu thập tấm ván khuôn và tách tấm nhỏ =====
        Dim fullPanels As New List(Of NestingEngine.PanelItem)
        Dim smallPanels As New List(Of NestingEngine.PanelItem)
        Dim nextPanelId As Integer = 0
        Dim activeMain As New Active_main
        ' When Kiem_Tra_Ban_Quyen99 is False, the Active_main dialog is shown and the command ends
        ' before any block is read.
        If Not activeMain.Kiem_Tra_Ban_Quyen99 Then
            acadApp.ShowModalDialog(activeMain)
            Return
        End If
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            For i As Integer = 0 To selRes.Value.Count - 1
                ' Only block references that carry XData are considered; every other selected
                ' object is skipped.
                Dim br = TryCast(tr.GetObject(selRes.Value(i).ObjectId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockReference)
                If br Is Nothing Then Continue For
                ' Kiểm tra XData
                Dim xd = br.XData
                If xd Is Nothing Then Continue For
                Dim isVan As Boolean = False
                Dim maVan As String = ""
                Dim kieu As String = ""
                Dim meoXYt As String = ""
                ' Strings are taken only after a 1001 group named VALLAVAN_VANKHUON; the first
                ' three 1000 strings become maVan, kieu and meoXYt. Example: "VK_01", "VanChuan",
                ' "600x1200" describes a standard 600 by 1200 panel. isVan stays True past later
                ' 1001 groups, so another application's strings can fill fields that are still
                ' empty.
                For Each tv As TypedValue In xd.AsArray()
                    If tv.TypeCode = 1001 AndAlso tv.Value.ToString() = "VALLAVAN_VANKHUON" Then
                        isVan = True
                    End If
                    If isVan AndAlso tv.TypeCode = 1000 Then
                        If String.IsNullOrEmpty(maVan) Then
                            maVan = tv.Value.ToString()
                        ElseIf String.IsNullOrEmpty(kieu) Then
                            kieu = tv.Value.ToString()
                        ElseIf String.IsNullOrEmpty(meoXYt) Then
                            meoXYt = tv.Value.ToString()
                        End If
                    End If
                Next
                If Not isVan Then Continue For

                ' Xác định kích thước tấm
                Dim pW As Double = 0, pH As Double = 0
                Dim meoVertices As List(Of Double()) = Nothing

                ' A "VanChuan" panel with an "x" in meoXYt takes its size from that text. If the
                ' text does not split into exactly two parts, both sizes stay 0 and the size check
                ' later skips the panel. All other panels are measured from their block
                ' definition.
                If kieu = "VanChuan" AndAlso meoXYt.Contains("x") Then
                    ' Tấm chữ nhật: parse từ XData "WxH"
                    Dim parts = meoXYt.Split("x"c)
                    If parts.Length = 2 Then
                        Double.TryParse(parts(0), pW)
                        Double.TryParse(parts(1), pH)
                    End If
                Else
                    ' Tấm méo: Lấy Extents từ geometry block definition
                    Dim blkRecord = DirectCast(tr.GetObject(br.BlockTableRecord, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), BlockTableRecord)
                    ' Geometry is read from the block definition in its own coordinates, so the
                    ' insert's scale and rotation are not applied. The extents cover every entity,
                    ' not only the outline.
                    Try
                        Dim localExt As Extents3d? = Nothing
                        Dim polyVerts As New List(Of Double())
                        Dim hasPolyline As Boolean = False

                        For Each objId As ObjectId In blkRecord
                            Dim ent = TryCast(tr.GetObject(objId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
                            If ent Is Nothing Then Continue For
                            Try
                                ' GeometricExtents can throw for some entities. The inner Try then
                                ' skips that entity entirely, including its vertices.
                                If Not localExt.HasValue Then
                                    localExt = ent.GeometricExtents
                                Else
                                    localExt = New Extents3d(
                                        New Point3d(Math.Min(localExt.Value.MinPoint.X, ent.GeometricExtents.MinPoint.X),
                                                    Math.Min(localExt.Value.MinPoint.Y, ent.GeometricExtents.MinPoint.Y), 0),
                                        New Point3d(Math.Max(localExt.Value.MaxPoint.X, ent.GeometricExtents.MaxPoint.X),
                                                    Math.Max(localExt.Value.MaxPoint.Y, ent.GeometricExtents.MaxPoint.Y), 0))
                                End If
                                ' Lưu đỉnh Polyline (chỉ lấy nếu có đủ 3+ điểm → tấm méo thực sự)
                                Dim poly = TryCast(ent, Polyline)
                                ' A polyline with at least three vertices replaces everything
                                ' collected so far, so the last such polyline in the definition
                                ' becomes the outline. Once one is found, lines are no longer
                                ' collected.
                                If poly IsNot Nothing AndAlso poly.NumberOfVertices >= 3 Then
                                    polyVerts.Clear()
                                    hasPolyline = True
                                    For vi As Integer = 0 To poly.NumberOfVertices - 1
                                        Dim pt = poly.GetPoint2dAt(vi)
                                        polyVerts.Add({pt.X, pt.Y})
                                    Next
                                End If
                                ' Fallback: Line entities (nếu không có Polyline)
                                Dim ln = TryCast(ent, Line)
                                ' Each line adds its start and end points as a consecutive pair,
                                ' which the chaining step below reads back as a segment.
                                If ln IsNot Nothing AndAlso Not hasPolyline Then
                                    polyVerts.Add({ln.StartPoint.X, ln.StartPoint.Y})
                                    polyVerts.Add({ln.EndPoint.X, ln.EndPoint.Y})
                                End If
                            Catch : End Try
                        Next

                        ' Nếu chưa có Polyline, thử nối Lines bằng greedy chain
                        If Not hasPolyline AndAlso polyVerts.Count >= 2 Then
                            ' Loose segments are chained greedily, starting from the longest. The
                            ' chain's end is matched, within 0.5 units on each axis, to either end
                            ' of a remaining segment, searching from the end of the list. The
                            ' segment's other end is then appended. Chaining stops when no segment
                            ' touches the end or when the next point is back at the start.
                            Dim chained As New List(Of Double())
                            Dim segments As New List(Of Tuple(Of Double(), Double()))
                            For si As Integer = 0 To polyVerts.Count - 1 Step 2
                                If si + 1 < polyVerts.Count Then
                                    segments.Add(New Tuple(Of Double(), Double())(polyVerts(si), polyVerts(si + 1)))
                                End If
                            Next
                            If segments.Count > 0 Then
                                segments = segments.OrderByDescending(Function(s) (s.Item1(0) - s.Item2(0)) ^ 2 + (s.Item1(1) - s.Item2(1)) ^ 2).ToList()
                                Dim first = segments(0)
                                segments.RemoveAt(0)
                                chained.Add(first.Item1) : chained.Add(first.Item2)
                                Do While segments.Count > 0
                                    Dim ep = chained.Last()
                                    Dim found As Integer = -1
                                    Dim revd As Boolean = False
                                    For j As Integer = segments.Count - 1 To 0 Step -1
                                        Dim seg = segments(j)
                                        If Math.Abs(seg.Item1(0) - ep(0)) < 0.5 AndAlso Math.Abs(seg.Item1(1) - ep(1)) < 0.5 Then
                                            found = j : revd = False : Exit For
                                        ElseIf Math.Abs(seg.Item2(0) - ep(0)) < 0.5 AndAlso Math.Abs(seg.Item2(1) - ep(1)) < 0.5 Then
                                            found = j : revd = True : Exit For
                                        End If
                                    Next
                                    If found >= 0 Then
                                        Dim seg = segments(found) : segments.RemoveAt(found)
                                        Dim nPt = If(revd, seg.Item1, seg.Item2)
                                        ' Returning to the first point ends the chain without
                                        ' adding that point again. A square drawn as four lines
                                        ' yields its four corners.
                                        If Math.Abs(nPt(0) - chained(0)(0)) < 0.5 AndAlso Math.Abs(nPt(1) - chained(0)(1)) < 0.5 Then Exit Do
                                        chained.Add(nPt)
                                    Else : Exit Do : End If
                                Loop
                                polyVerts = chained
                                ' After chaining, the points are treated as an ordered outline. If
                                ' no segment pair existed, hasPolyline stays False and the points
                                ' are later ordered by angle.
                                hasPolyline = True
                            End If
                        End If

                        ' Tính W×H và chuẩn hóa tọa độ về gốc (0,0)
                        If localExt.HasValue Then
                            ' Width and height are rounded to whole units from the combined
                            ' extents. Example: extents from X -0.4 to 599.7 give a width of 600.
                            pW = Math.Round(localExt.Value.MaxPoint.X - localExt.Value.MinPoint.X)
                            pH = Math.Round(localExt.Value.MaxPoint.Y - localExt.Value.MinPoint.Y)
                            Dim localOX As Double = localExt.Value.MinPoint.X
                            Dim localOY As Double = localExt.Value.MinPoint.Y

                            ' Chuẩn hóa meoVertices (tọa độ local, gốc tại đỉnh min-X-Y)
                            If polyVerts.Count >= 3 Then
                                Dim normalized As New List(Of Double())
                                For vi As Integer = 0 To polyVerts.Count - 1
                                    ' Vertices are shifted so that the extents' minimum corner
                                    ' becomes the origin, then rounded to 0.1.
                                    Dim px As Double = Math.Round(polyVerts(vi)(0) - localOX, 1)
                                    Dim py As Double = Math.Round(polyVerts(vi)(1) - localOY, 1)
                                    ' For an ordered outline, only consecutive repeats within 0.5
                                    ' units are dropped. For unordered points, any point repeating
                                    ' an earlier kept point is dropped.
                                    If hasPolyline AndAlso normalized.Count > 0 Then
                                        Dim last = normalized.Last()
                                        If Math.Abs(last(0) - px) < 0.5 AndAlso Math.Abs(last(1) - py) < 0.5 Then Continue For
                                    ElseIf Not hasPolyline Then
                                        Dim dup As Boolean = False
                                        For Each ev In normalized
                                            If Math.Abs(ev(0) - px) < 0.5 AndAlso Math.Abs(ev(1) - py) < 0.5 Then dup = True : Exit For
                                        Next
                                        If dup Then Continue For
                                    End If
                                    normalized.Add({px, py})
                                Next
                                If normalized.Count >= 3 Then
                                    If hasPolyline Then
                                        ' Kiểm tra điểm đầu == điểm cuối → loại bỏ trùng
                                        If normalized.Count > 3 Then
                                            ' A closing vertex equal to the first is removed only
                                            ' when more than three vertices remain, so a triangle
                                            ' never shrinks to two points.
                                            Dim fst = normalized.First()
                                            Dim lst = normalized.Last()
                                            If Math.Abs(fst(0) - lst(0)) < 0.5 AndAlso Math.Abs(fst(1) - lst(1)) < 0.5 Then
                                                normalized.RemoveAt(normalized.Count - 1)
                                            End If
                                        End If
                                        meoVertices = normalized
                                    Else
                                        ' Điểm rời rạc: sắp vòng tròn theo góc quanh trọng tâm
                                        Dim cx As Double = normalized.Average(Function(v) v(0))
                                        ' Unordered points are sorted by their angle around the
                                        ' centroid, which gives the correct outline order for
                                        ' convex shapes.
                                        Dim cy As Double = normalized.Average(Function(v) v(1))
                                        normalized.Sort(Function(a, b) Math.Atan2(a(1) - cy, a(0) - cx).CompareTo(Math.Atan2(b(1) - cy, b(0) - cx)))
                                        meoVertices = normalized
                                    End If
                                End If
                            End If
                        End If
                    Catch : End Try
                End If

                ' Panels with either side under 1 unit are left out of nesting without a message;
                ' this includes every failed size parse.
                If pW < 1 OrElse pH < 1 Then Continue For

                ' Any kieu other than "VanChuan", including an empty one, makes the panel
                ' irregular, and only irregular panels carry vertices.
                Dim isMeo As Boolean = (kieu <> "VanChuan")
                ' Ids are assigned from 0 in reading order, and the result table shows Id + 1.
                ' SourceHandle keeps the insert's handle value so NEST_FIND_VALLAVAN can find the
                ' block again.
                Dim panel As New NestingEngine.PanelItem() With {
                    .Id = nextPanelId,
                    .Width = pW,
                    .Height = pH,
                    .Label = br.Name,
                    .IsMeo = isMeo,
                    .SourceHandle = br.Handle.Value,
                    .MeoVertices = If(isMeo, meoVertices, Nothing)
                }
                nextPanelId += 1

                ' Tách tấm nhỏ: so sánh với kích thước tấm nguyên
                ' Nếu cạnh dài = max(W,H) VÀ cạnh ngắn = min(W,H) → Tấm nguyên
                Dim isFull As Boolean = False
                ' Only rectangular panels can be full. The longer side must match the sheet's
                ' longer side and the shorter side the shorter one, within 0.001, in either
                ' orientation. Example: on a 2440 by 1220 sheet, a 1220 by 2440 panel is full,
                ' while a 2440 by 1200 panel goes to packing.
                If Not isMeo Then
                    isFull = (Math.Abs(Math.Max(pW, pH) - Math.Max(sheetW, sheetH)) <= 0.001 AndAlso
                              Math.Abs(Math.Min(pW, pH) - Math.Min(sheetW, sheetH)) <= 0.001)
                End If
                If isFull Then
                    fullPanels.Add(panel)  ' Tấm nguyên → Giữ nguyên
                Else
                    smallPanels.Add(panel) ' Xử lý tách/xếp
                End If

                ' nextPanelId has already been incremented, so the printed number is the 1-based
                ' Id shown in the table.
                ed.WriteMessage(vbLf &
                    $"[DEBUG] Tấm {nextPanelId}: W={pW:F4}, H={pH:F4} | isMeo={isMeo} | isFull={isFull}")
            Next
            tr.Commit()
        End Using

        ' Returns when no selected block produced a usable panel.
        If smallPanels.Count = 0 AndAlso fullPanels.Count = 0 Then
            ed.WriteMessage(vbLf & ">> Không tìm thấy tấm ván nào có XData VALLAVAN_VANKHUON.")
            Return
        End If

        ' ===== Bước 3: Chạy thuật toán BLF tối ưu xếp CHỈ tấm nhỏ/méo =====
        Dim sheets = NestingEngine.Pack(
            smallPanels, sheetW, sheetH, sawKerf, canFlip, canReverse)

        ' Tổng: tấm nguyên giữ nguyên + tấm nguyên dùng để cắt
        Dim totalSheets As Integer = fullPanels.Count + sheets.Count

        ' Full panels never enter NestingEngine.Pack; each counts as one sheet to buy, so the
        ' total is the full panels plus the packed sheets.
        ed.WriteMessage(vbLf & $">> Tấm nguyên giữ nguyên: {fullPanels.Count}")
        ed.WriteMessage(vbLf & $">> Tấm cắt cần xếp: {smallPanels.Count} → xếp vào {sheets.Count} tấm nguyên")
        ed.WriteMessage(vbLf & $">> TỔNG TẤM NGUYÊN CẦN MUA: {totalSheets}")

        ' ===== Bước 4: Pick điểm đặt sơ đồ =====
        Dim ppr = ed.GetPoint(vbLf & ">> Chọn điểm đặt sơ đồ cắt ván:")
        If ppr.Status <> PromptStatus.OK Then Return

        Dim basePt As Point3d = ppr.Value
        ' Sheets are laid out left to right with 500 units between them.
        Dim spacing As Double = 500 ' Khoảng cách ngang giữa các tấm ván
        Dim startX As Double = basePt.X
        Dim startY As Double = basePt.Y

        ' Luôn lưu vị trí gốc
        Dim cutSheetX As Double = basePt.X
        ' These stay at the picked point when there are no full panels. Table rows for full panels
        ' read them.
        Dim cutSheetY As Double = basePt.Y

        ' Vị trí gốc của từng tấm cắt theo chỉ số sheet
        Dim panelMapping As New Dictionary(Of Integer, Point2d)

        ' ===== Bước 5: Vẽ sơ đồ lên không gian Model =====
        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim btr As BlockTableRecord = DirectCast(
                tr.GetObject(db.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), BlockTableRecord)

            ' Layer
            Dim plLayerName As String = "SC_CutSheet"
            ' EnsureLayer runs before any entity is given this layer name.
            ScaffoldHelper.EnsureLayer(plLayerName, 7)

            ' Text height mặc định
            Dim bTextH As Double = 80
            ' Text height is fixed at 80 drawing units. Labels sit below each sheet at 1.5 and 3.2
            ' text heights.
            If bTextH < 30 Then bTextH = 80

            ' Đếm số tấm đã vẽ theo hàng (tối đa 10 tấm/hàng)
            Dim tilesInRow = 0
            Dim maxTilesPerRow = 10

            ' 1. Vẽ nhóm tấm nguyên giữ nguyên ở đầu tiên
            If fullPanels.Count > 0 Then
                ' All full panels are shown as one hatched sheet outline with a count, which takes
                ' the first slot of the first row.
                Dim pl As New Polyline()
                pl.AddVertexAt(0, New Point2d(startX, startY), 0, 0, 0)
                pl.AddVertexAt(1, New Point2d(startX + sheetW, startY), 0, 0, 0)
                pl.AddVertexAt(2, New Point2d(startX + sheetW, startY + sheetH), 0, 0, 0)
                pl.AddVertexAt(3, New Point2d(startX, startY + sheetH), 0, 0, 0)
                pl.Closed = True
                pl.ColorIndex = 42
                pl.Layer = plLayerName
                btr.AppendEntity(pl)
                tr.AddNewlyCreatedDBObject(pl, True)

                Dim fullHatch As New Hatch()
                fullHatch.SetHatchPattern(HatchPatternType.PreDefined, "ANSI31")
                fullHatch.PatternScale = 20
                fullHatch.ColorIndex = 42
                fullHatch.Layer = plLayerName
                btr.AppendEntity(fullHatch)
                tr.AddNewlyCreatedDBObject(fullHatch, True)

                ' The hatch is appended and added to the transaction before it is made associative
                ' and given its loop. An associative boundary requires both objects to be in the
                ' database.
                fullHatch.Associative = True
                fullHatch.AppendLoop(HatchLoopTypes.Outermost, New ObjectIdCollection({pl.ObjectId}))
                fullHatch.EvaluateHatch(True)

                Dim tFull As New DBText()
                tFull.TextString = $"TẤM NGUYÊN {sheetW}x{sheetH}"
                tFull.Height = bTextH
                tFull.Position = New Point3d(startX, startY - bTextH * 1.5, 0)
                tFull.ColorIndex = 7
                tFull.Layer = plLayerName
                btr.AppendEntity(tFull)
                tr.AddNewlyCreatedDBObject(tFull, True)

                Dim tSum As New DBText()
                tSum.TextString = $"SL: {fullPanels.Count} tấm"
                tSum.Height = bTextH
                tSum.Position = New Point3d(startX, startY - bTextH * 3.2, 0)
                tSum.ColorIndex = 2
                tSum.Layer = plLayerName
                btr.AppendEntity(tSum)
                tr.AddNewlyCreatedDBObject(tSum, True)

                ' Gốc tấm nguyên để tính tâm trong bảng kết quả
                cutSheetX = startX
                cutSheetY = startY

                ' Vẽ tiếp phía bên phải tấm nguyên
                startX += sheetW + spacing
                tilesInRow += 1
            End If

            ' Danh sách màu (ACI) để các tấm dễ phân biệt
            ' 1:Đỏ, 2:Vàng, 3:Xanh lá, 4:Cyan, 5:Xanh dương, 6:Magenta, 30:Cam, 40:Nâu, 50:Hồng, 60:Tím...
            Dim colors() As Integer = {1, 2, 3, 4, 5, 6, 30, 40, 50, 60, 70, 80, 90, 100, 110, 120, 130, 140, 150}

            ' 2. Vẽ tấm nhỏ/méo được xếp theo sheets
            For Each sheet In sheets
                ' Xuống hàng mới nếu đủ 10 tấm
                If tilesInRow >= maxTilesPerRow Then
                    ' After ten slots, counting the full-panel group, layout wraps to a new row. X
                    ' returns to the picked point, and Y drops by one sheet height plus the
                    ' spacing plus five text heights. Example: 1220 + 500 + 400 moves each new row
                    ' down by 2120.
                    tilesInRow = 0
                    startX = basePt.X
                    startY -= (sheetH + spacing + bTextH * 5)
                End If

                Dim sheetBaseY As Double = startY

                ' Outline tấm nguyên (Polyline)
                Dim pl As New Polyline()
                pl.AddVertexAt(0, New Point2d(startX, sheetBaseY), 0, 0, 0)
                pl.AddVertexAt(1, New Point2d(startX + sheetW, sheetBaseY), 0, 0, 0)
                pl.AddVertexAt(2, New Point2d(startX + sheetW, sheetBaseY + sheetH), 0, 0, 0)
                pl.AddVertexAt(3, New Point2d(startX, sheetBaseY + sheetH), 0, 0, 0)
                pl.Closed = True
                pl.ColorIndex = 7
                pl.Layer = plLayerName
                btr.AppendEntity(pl)
                tr.AddNewlyCreatedDBObject(pl, True)

                ' Vẽ từng panel đã đặt (rotation đã commit vào data trong Pack)
                Dim patternIdx As Integer = 0
                For Each p In sheet.Panels
                    ' Gán mã màu theo thứ tự tấm đã đặt trong sheet
                    Dim currentClr = colors(patternIdx Mod colors.Length)
                    ' Colours cycle by placement order within one sheet; with 19 entries, the 20th
                    ' panel reuses colour 1. DrawPanelOnSheet adds each panel's placed offset to
                    ' the sheet's lower-left corner.
                    DrawPanelOnSheet(btr, tr, p, startX, sheetBaseY, currentClr, bTextH, plLayerName)
                    patternIdx += 1
                Next

                ' Lưu gốc tấm cắt để tính tâm các tấm trong bảng kết quả
                panelMapping(sheet.Index) = New Point2d(startX, startY)

                ' Nhãn sheet
                Dim tSheet As New DBText()
                ' After drawing its panels, each sheet's lower-left corner is stored in
                ' panelMapping under its Index, so panel centres can be computed for the table
                ' later. Labels and table sheet numbers both show Index + 1.
                tSheet.TextString = $"TẤM CẮT #{sheet.Index + 1} ({sheet.Panels.Count} tấm)"
                tSheet.Height = bTextH
                tSheet.Position = New Point3d(startX, startY - bTextH * 1.5, 0)
                tSheet.ColorIndex = 7
                tSheet.Layer = plLayerName
                btr.AppendEntity(tSheet)
                tr.AddNewlyCreatedDBObject(tSheet, True)

                ' Hiệu suất
                Dim totalPanelArea As Double = 0
                ' Efficiency compares the placed panels' total area with the sheet's area,
                ' ignoring kerf. Example: panels totalling 2,381,440 on a 2440 by 1220 sheet
                ' (2,976,800) give 80%, which is coloured green (ACI 3). Values from 50% to under
                ' 80% are yellow, and anything lower is red.
                For Each p In sheet.Panels
                    totalPanelArea += p.PlacedW * p.PlacedH
                Next
                Dim sheetArea As Double = sheetW * sheetH
                Dim effPct As Double = Math.Round(totalPanelArea / sheetArea * 100, 1)

                Dim tEff As New DBText()
                tEff.TextString = $"Hiệu suất: {effPct}%"
                tEff.Height = bTextH
                tEff.Position = New Point3d(startX, startY - bTextH * 3.2, 0)
                tEff.ColorIndex = If(effPct >= 80, 3, If(effPct >= 50, 2, 1))
                tEff.Layer = plLayerName
                btr.AppendEntity(tEff)
                tr.AddNewlyCreatedDBObject(tEff, True)

                ' Sang vị trí tiếp theo
                startX += sheetW + spacing
                tilesInRow += 1
            Next

            ' Tổng kết
            Dim tSum2 As New MText()
            tSum2.Contents = "TỔNG KẾT:\P" &
                $"- Tấm nguyên giữ nguyên: {fullPanels.Count}\P" &
                $"- Tấm cắt ghép: {smallPanels.Count} -> {sheets.Count} tấm nguyên\P" &
                $"- TỔNG CẦN MUA: {totalSheets} tấm ({sheetW}x{sheetH})\P" &
                $"- Mạch cưa: {sawKerf} mm"
            tSum2.TextHeight = bTextH * 1.2
            ' The summary goes one sheet height plus the spacing below the last row's base line,
            ' at the picked X.
            tSum2.Location = New Point3d(basePt.X, startY - (sheetH + spacing), 0)
            tSum2.Width = sheetW * 5
            tSum2.ColorIndex = 7
            tSum2.Layer = plLayerName
            btr.AppendEntity(tSum2)
            tr.AddNewlyCreatedDBObject(tSum2, True)

            tr.Commit()
        End Using

        ed.WriteMessage(vbLf & $">> ĐÃ VẼ SƠ ĐỒ CẮT VÁN THÀNH CÔNG! Tổng: {totalSheets} tấm nguyên.")

        ' === PUSH DỮ LIỆU LÊN BẢNG GIẢI PHÁP (WPF) ===
            ' Any exception while building the result table or pushing it to the palette is
            ' swallowed; the drawing is already committed by this point.
            Try
                Dim bgGiaCa As New List(Of NestingEngine.PanelItem)
                bgGiaCa.AddRange(fullPanels)
                For Each s In sheets
                    bgGiaCa.AddRange(s.Panels)
                Next

                Dim resultList As New List(Of NestingWPF.DisplayItem)
                ' Xếp những tấm nguyên lên đầu bảng
                For Each p In fullPanels
                    ' Every full-panel row points to the centre of the single full-sheet outline.
                    ' Example: a picked point (0,0) with a 2440 by 1220 sheet gives the centre
                    ' (1220,610).
                    Dim dtItem As New NestingWPF.DisplayItem()
                    dtItem.Id = p.Id + 1
                    dtItem.SizeText = $"{Math.Round(p.Width)}x{Math.Round(p.Height)}"
                    dtItem.TypeText = "Nguyên"
                    dtItem.SheetNo = "-"
                    dtItem.HandleValue = p.SourceHandle ' GÁN HANDLE
                    dtItem.CutSheetCX = cutSheetX + sheetW / 2.0
                    dtItem.CutSheetCY = cutSheetY + sheetH / 2.0
                    resultList.Add(dtItem)
                Next

                ' Tâm của từng tấm cắt trên sơ đồ = gốc tấm nguyên + vị trí đặt
                For Each s In sheets
                    Dim bottomLeft As New Point2d(0, 0)
                    ' Every drawn sheet has an entry. A missing key would leave the corner at
                    ' TryGetValue's default of (0,0).
                    panelMapping.TryGetValue(s.Index, bottomLeft) ' Tọa độ gốc của tấm
                    For Each p In s.Panels
                        Dim typeStr = If(p.IsMeo, "Méo", "Cắt")
                        If p.WasFlipped Then typeStr &= " (Xoay)"
                        Dim dtItem As New NestingWPF.DisplayItem()
                        dtItem.Id = p.Id + 1
                        dtItem.SizeText = $"{Math.Round(p.PlacedW)}x{Math.Round(p.PlacedH)}"
                        dtItem.TypeText = typeStr
                        dtItem.SheetNo = $"#{s.Index + 1}"
                        dtItem.HandleValue = p.SourceHandle ' GÁN HANDLE
                        ' Example: a sheet drawn at (2940,0) with a panel placed at X 100 and 600
                        ' wide gives a centre X of 2940 + 100 + 300 = 3340.
                        dtItem.CutSheetCX = bottomLeft.X + p.PlacedX + p.PlacedW / 2.0
                        dtItem.CutSheetCY = bottomLeft.Y + p.PlacedY + p.PlacedH / 2.0
                        resultList.Add(dtItem)
                    Next
                Next
                ' _PanelMap is rebuilt on every run, whether or not the nesting palette is open,
                ' for NEST_FIND_VALLAVAN.
                _PanelMap.Clear()
                ' Every result row becomes one map entry, full panels included, so several entries
                ' can share the full-sheet centre.
                For Each p In resultList
                    _PanelMap.Add(New PanelMapItem() With {
                        .SourceHandle = p.HandleValue, ' Handle block nguồn
                        .CutSheetCX = p.CutSheetCX,
                        .CutSheetCY = p.CutSheetCY,
                        .CutSheetW = 200,
                        .CutSheetH = 200
                    })
                Next


                ' Invoke luồng UI
                _NestingWPF?.Dispatcher.Invoke(Sub()
                                                  ' Dispatcher.Invoke runs this on the control's UI
                                                  ' thread. The summary gains an extra line when
                                                  ' NestingEngine.UnplaceablePanels, read after Pack
                                                  ' has run, is non-empty.
                                                  Dim summaryStr As String = "✅ Đã xếp xong!" & vbLf &
                                                   $"• Tấm nguyên: {fullPanels.Count}" & vbLf &
                                                   $"• Tấm cắt: {smallPanels.Count} → {sheets.Count} tấm"
                                                  If NestingEngine.UnplaceablePanels.Count > 0 Then
                                                      summaryStr = summaryStr & vbLf & $"⚠️ Quá khổ (bỏ qua): {NestingEngine.UnplaceablePanels.Count} tấm"
                                                  End If
                                                  summaryStr = summaryStr & vbLf & $"• TỔNG MUA: {totalSheets} tấm"
                                                  _NestingWPF.tbResult.Text = summaryStr
                                                  _NestingWPF.dgPanels.ItemsSource = resultList
                                              End Sub)
            Catch ex As System.Exception

            End Try

    End Sub

    ''' <summary>Vẽ 1 tấm ván lên sơ đồ cắt (viền, hatch, nhãn, đường méo).</summary>
    Private Shared Sub DrawPanelOnSheet(btr As BlockTableRecord, tr As Transaction,
                                        p As NestingEngine.PanelItem,
                                        sheetX As Double, sheetBaseY As Double,
                                        clrIdx As Integer, textH As Double,
                                        layerName As String)
        ' A panel's position is the sheet corner plus its placed offset. The rectangle always uses
        ' the placed width and height, so an irregular panel appears as its bounding box with its
        ' outline drawn inside.
        Dim px = sheetX + p.PlacedX
        Dim py = sheetBaseY + p.PlacedY

        ' Khung tấm (Polyline chữ nhật)
        Dim pl As New Polyline()
        pl.AddVertexAt(0, New Point2d(px, py), 0, 0, 0)
        pl.AddVertexAt(1, New Point2d(px + p.PlacedW, py), 0, 0, 0)
        pl.AddVertexAt(2, New Point2d(px + p.PlacedW, py + p.PlacedH), 0, 0, 0)
        pl.AddVertexAt(3, New Point2d(px, py + p.PlacedH), 0, 0, 0)
        pl.Closed = True
        pl.ColorIndex = clrIdx
        pl.Layer = layerName
        btr.AppendEntity(pl)
        tr.AddNewlyCreatedDBObject(pl, True)

        ' Vẽ Fill Hatch cho tấm chữ nhật
        If Not p.IsMeo Then
            ' Only rectangular panels get the ANSI31 fill; irregular panels get their own outline
            ' hatch below. A hatch failure is ignored and leaves just the frame.
            Try
                Dim hatchFill As New Hatch()
                hatchFill.SetHatchPattern(HatchPatternType.PreDefined, "ANSI31")
                hatchFill.PatternScale = 10
                hatchFill.ColorIndex = clrIdx
                hatchFill.Layer = layerName
                btr.AppendEntity(hatchFill)
                tr.AddNewlyCreatedDBObject(hatchFill, True)

                hatchFill.Associative = True
                Dim objs As New ObjectIdCollection()
                objs.Add(pl.ObjectId)
                hatchFill.AppendLoop(HatchLoopTypes.Outermost, objs)
                hatchFill.EvaluateHatch(True)
            Catch : End Try
        End If

        ' Label kích thước
        Dim txtH As Double = textH * 0.7
        ' Label height is 70% of the sheet text height, with a minimum of 20. Example: 80 gives
        ' 56.
        If txtH < 20 Then txtH = 20
        Dim txt As New DBText()
        txt.TextString = $"{Math.Round(p.PlacedW)}x{Math.Round(p.PlacedH)}" & If(p.IsMeo, " (MÉO)", "")
        txt.Height = txtH
        txt.Position = New Point3d(px + 5, py + p.PlacedH / 2.0 - txtH / 2.0, 0)
        txt.ColorIndex = 7
        txt.Layer = layerName
        btr.AppendEntity(txt)
        tr.AddNewlyCreatedDBObject(txt, True)

        ' VẼ TẤM MÉO VỚI ĐƯỜNG VIỀN ĐỎ + VÙNG GẠCH CHÉO
        If p.IsMeo AndAlso p.MeoVertices IsNot Nothing AndAlso p.MeoVertices.Count >= 3 Then
            Try
                ' Ánh xạ từ Local AABB (p.Width×p.Height) sang vùng đã đặt (p.PlacedW×p.PlacedH)
                ' PlacedW = chiều ngang trên sheet, PlacedH = chiều dọc trên sheet.
                ' Nếu xoay 90°, Width↔Height bị đổi.
                Dim isRotated As Boolean = Math.Abs(p.PlacedW - p.Height) < 2.0 AndAlso Math.Abs(p.PlacedH - p.Width) < 2.0
                ' The panel counts as turned 90 degrees when its placed width and height match its
                ' height and width within 2 units. sx and sy then scale for any difference between
                ' the placed box and the local box.
                Dim locW As Double = If(isRotated, p.Height, p.Width)
                Dim locH As Double = If(isRotated, p.Width, p.Height)
                Dim sx As Double = p.PlacedW / locW
                Dim sy As Double = p.PlacedH / locH
                ' Vẽ đường viền đa giác đỏ (Polyline đóng) tại góc đặt (px, py)
                Dim poly As New Polyline()
                For vi As Integer = 0 To p.MeoVertices.Count - 1
                    ' Hoán đổi chiều X,Y khi tấm đã xoay
                    Dim rawX As Double
                    Dim rawY As Double
                    ' A turned panel maps each local vertex (x, y) to (y, Width − x). Example: a
                    ' 600 by 300 panel placed as 300 by 600 sends vertex (0,300) to (300,600), the
                    ' top-right corner of the placed box.
                    If isRotated Then
                        rawX = p.MeoVertices(vi)(1) * sx
                        rawY = (p.Width - p.MeoVertices(vi)(0)) * sy
                    Else
                        rawX = p.MeoVertices(vi)(0) * sx
                        rawY = p.MeoVertices(vi)(1) * sy
                    End If
                    poly.AddVertexAt(vi, New Point2d(px + rawX, py + rawY), 0, 0, 0)
                Next
                poly.Closed = True
                poly.ColorIndex = 1       ' 1 = Đỏ
                poly.LineWeight = LineWeight.LineWeight050
                poly.Layer = layerName
                btr.AppendEntity(poly)
                tr.AddNewlyCreatedDBObject(poly, True)

                ' Vẽ Hatch ANSI37 bên trong đường méo
                Try
                    ' The inner Try keeps the red outline when only the hatch fails.
                    Dim meoHatch As New Hatch()
                    meoHatch.SetHatchPattern(HatchPatternType.PreDefined, "ANSI37")
                    meoHatch.PatternScale = 8
                    meoHatch.ColorIndex = 1
                    meoHatch.Layer = layerName
                    btr.AppendEntity(meoHatch)
                    tr.AddNewlyCreatedDBObject(meoHatch, True)

                    meoHatch.Associative = True
                    Dim objs As New ObjectIdCollection()
                    objs.Add(poly.ObjectId)
                    meoHatch.AppendLoop(HatchLoopTypes.Outermost, objs)
                    meoHatch.EvaluateHatch(True)
                Catch : End Try
            Catch : End Try
        ElseIf p.IsMeo Then
            ' Fallback: Chỉ vẽ X nếu không có đỉnh thực tế
            Dim line1 As New Line(New Point3d(px, py, 0), New Point3d(px + p.PlacedW, py + p.PlacedH, 0))
            ' When usable vertices are missing, an irregular panel is marked with a red cross over
            ' its placed box.
            line1.ColorIndex = 1 : line1.Layer = layerName
            btr.AppendEntity(line1) : tr.AddNewlyCreatedDBObject(line1, True)

            Dim line2 As New Line(New Point3d(px + p.PlacedW, py, 0), New Point3d(px, py + p.PlacedH, 0))
            line2.ColorIndex = 1 : line2.Layer = layerName
            btr.AppendEntity(line2) : tr.AddNewlyCreatedDBObject(line2, True)
        End If

    End Sub

    ''' <summary>
    ''' Links a formwork panel with its place on the cut layout. The picked point is compared with
    ''' every _PanelMap entry's cut-sheet centre and, when the handle resolves, with the centre of
    ''' the source block's extents. The nearest of all these wins, on either side. Old link graphics
    ''' are erased, then a line and two circles join the source and cut centres, and the view zooms
    ''' to fit both.
    ''' </summary>
    <CommandMethod("NEST_FIND_VALLAVAN")>
    Public Shared Sub NestFindPanel_VALLAVAN()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        If doc Is Nothing Then Return
        Dim db As Database = doc.Database
        Dim ed As Editor = doc.Editor

        ' _PanelMap exists only in memory and is filled by NEST_VK_VALLAVAN in the current
        ' session; it is not stored in the drawing.
        If _PanelMap Is Nothing OrElse _PanelMap.Count = 0 Then
            ed.WriteMessage(vbLf & ">> Chưa có dữ liệu xếp ván. Hãy chạy lệnh NEST_VK_VALLAVAN trước.")
            Return
        End If

        ' 1. Hỏi user pick điểm trên Mặt bằng hoặc tấm ván trên Sơ đồ cắt
        Dim ppr = ed.GetPoint(vbLf & ">> Chọn điểm trên tấm (block trên MB hoặc tấm trên sơ đồ cắt):")
        If ppr.Status <> PromptStatus.OK Then Return
        Dim pt As Point3d = ppr.Value

        ' 2. Tìm tấm NGUỒN MB/CUT gần tọa độ pt nhất
        Dim bestDist As Double = Double.MaxValue
        Dim bestItem As PanelMapItem = Nothing
        Dim isBtr As Boolean = False

        For Each item In _PanelMap
            ' So sánh với tâm tấm trên sơ đồ cắt
            Dim dx As Double = pt.X - item.CutSheetCX
            Dim dy As Double = pt.Y - item.CutSheetCY
            Dim dist As Double = Math.Sqrt(dx * dx + dy * dy)

            If dist < bestDist Then
                bestDist = dist
                bestItem = item
                isBtr = True
            End If

            ' So sánh với tâm block nguồn trên bản vẽ (dựa vào Handle)
            If item.SourceHandle <> 0 Then
                ' Entries with handle 0 are skipped. A handle that no longer resolves, or an
                ' entity whose extents can't be read, adds no model-side distance.
                Try
                    Dim h = New Handle(item.SourceHandle)
                    Dim objId As ObjectId = ObjectId.Null
                    ' TryGetObjectId chuyển từ Handle ra ObjectId thực tế
                    If db.TryGetObjectId(h, objId) Then
                        ' Each entry uses its own OpenCloseTransaction to read the source block,
                        ' so no regular transaction is held open across the loop.
                        Using tr As OpenCloseTransaction = db.TransactionManager.StartOpenCloseTransaction()
                            Dim ent = TryCast(tr.GetObject(objId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
                            If ent IsNot Nothing Then
                                Dim ext = ent.GeometricExtents
                                ' Tâm của Block
                                Dim cx As Double = (ext.MinPoint.X + ext.MaxPoint.X) / 2.0
                                Dim cy As Double = (ext.MinPoint.Y + ext.MaxPoint.Y) / 2.0

                                Dim modeldx As Double = pt.X - cx
                                Dim modeldy As Double = pt.Y - cy
                                Dim distModel As Double = Math.Sqrt(modeldx * modeldx + modeldy * modeldy)
                                If distModel < bestDist Then
                                    bestDist = distModel
                                    bestItem = item
                                    isBtr = False
                                End If
                            End If
                            tr.Commit()
                        End Using
                    End If
                Catch : End Try
            End If
        Next

        If bestItem Is Nothing Then
            ed.WriteMessage(vbLf & ">> Không tìm thấy tấm nào gần điểm đã chọn.")
            Return
        End If

        ' 3. Vẽ đường nối với 2 vòng tròn đánh dấu và Zoom
        Using dl As DocumentLock = doc.LockDocument()
            Using tr As Transaction = db.TransactionManager.StartTransaction()
                Dim btr = DirectCast(tr.GetObject(db.CurrentSpaceId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite), BlockTableRecord)

                ' Tạo Layer mới cho Link Line
                ScaffoldHelper.EnsureLayer("SC_NestLink", 6) ' Màu 6 (Tím)

                ' Xóa các đường nối cũ nếu có
                Dim oldIds As New List(Of ObjectId)
                ' All entities on SC_NestLink in the current space are erased first, so only the
                ' latest link remains. They are collected before erasing so that the record is not
                ' modified while it is being enumerated.
                For Each id In btr
                    Dim e = TryCast(tr.GetObject(id, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
                    If e IsNot Nothing AndAlso e.Layer = "SC_NestLink" Then
                        oldIds.Add(id)
                    End If
                Next
                For Each oid In oldIds
                    Dim e = tr.GetObject(oid, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite)
                    e.Erase()
                Next

                ' Lấy tọa độ tâm tấm NGUỒN
                Dim srcPt3d As Point3d = Nothing
                If bestItem.SourceHandle <> 0 Then
                    Dim h = New Handle(bestItem.SourceHandle)
                    Dim objId As ObjectId = ObjectId.Null
                    If db.TryGetObjectId(h, objId) Then
                        Dim srcEnt = TryCast(tr.GetObject(objId, Autodesk.AutoCAD.DatabaseServices.OpenMode.ForRead), Entity)
                        If srcEnt IsNot Nothing Then
                            Dim ext = srcEnt.GeometricExtents
                            srcPt3d = New Point3d((ext.MinPoint.X + ext.MaxPoint.X) / 2.0, (ext.MinPoint.Y + ext.MaxPoint.Y) / 2.0, 0)
                        End If
                    End If
                End If

                ' Tâm tấm trên sơ đồ cắt
                Dim cutPt3d As New Point3d(bestItem.CutSheetCX, bestItem.CutSheetCY, 0)

                ' Đường nối nguồn → đích
                If srcPt3d <> Nothing Then
                    ' When the source block cannot be resolved, srcPt3d keeps its initial value
                    ' and nothing is drawn or zoomed, although the old links have already been
                    ' erased.
                    Dim ln As New Line(srcPt3d, cutPt3d)
                    ln.ColorIndex = 6 ' Tím
                    ln.Layer = "SC_NestLink"
                    ln.LinetypeScale = 5.0
                    btr.AppendEntity(ln)
                    tr.AddNewlyCreatedDBObject(ln, True)

                    ' -- Vẽ 2 vòng tròn đánh dấu 2 đầu NGUỒN & ĐÍCH --
                    Dim circleRadius As Double = 150.0

                    ' Vòng tròn Tấm NGUỒN
                    Dim c1 As New Circle(srcPt3d, Vector3d.ZAxis, circleRadius)
                    c1.ColorIndex = 6 ' Tím
                    c1.Layer = "SC_NestLink"
                    btr.AppendEntity(c1)
                    tr.AddNewlyCreatedDBObject(c1, True)

                    ' Vòng tròn Tấm ĐÍCH
                    Dim c2 As New Circle(cutPt3d, Vector3d.ZAxis, circleRadius)
                    c2.ColorIndex = 6 ' Tím
                    c2.Layer = "SC_NestLink"
                    btr.AppendEntity(c2)
                    tr.AddNewlyCreatedDBObject(c2, True)

                    ' -- Zoom norlazo cả 2 điểm --
                    Dim minX As Double = Math.Min(srcPt3d.X, cutPt3d.X)
                    Dim maxX As Double = Math.Max(srcPt3d.X, cutPt3d.X)
                    Dim minY As Double = Math.Min(srcPt3d.Y, cutPt3d.Y)
                    Dim maxY As Double = Math.Max(srcPt3d.Y, cutPt3d.Y)

                    ' Each side is padded by 15% of the span plus 500, and a total under 1000 is
                    ' raised to 5000. Example: points (0,0) and (10000,4000) give a 14000 by 6200
                    ' view centred on (5000,2000).
                    Dim paddingX As Double = (maxX - minX) * 0.15 + 500
                    Dim paddingY As Double = (maxY - minY) * 0.15 + 500

                    Dim targetWidth As Double = (maxX - minX) + (paddingX * 2)
                    Dim targetHeight As Double = (maxY - minY) + (paddingY * 2)

                    ' Nếu 2 bên quá sát thì nới Zoom tối thiểu
                    If targetWidth < 1000 Then targetWidth = 5000
                    If targetHeight < 1000 Then targetHeight = 5000

                    Dim vtr As New ViewTableRecord()
                    vtr.CenterPoint = New Point2d((minX + maxX) / 2.0, (minY + maxY) / 2.0)
                    vtr.Width = targetWidth
                    vtr.Height = targetHeight
                    ' SetCurrentView applies the view while the transaction is still open; the
                    ' transaction then commits along with the new link entities.
                    ed.SetCurrentView(vtr)

                    ed.WriteMessage(vbLf & $">> Đã nối tấm! (Handle: {bestItem.SourceHandle})")
                End If

                tr.Commit()
            End Using
        End Using


    End Sub
#End Region

End Class
End Namespace

' Registers an AutoCAD extension that, on load, hooks assembly resolution, fills two shared
' catalogues (steel entries and 3D block entries) from bitmap resources, and subscribes to the
' active document's pickfirst-selection event. A DocumentActivated handler re-subscribes whenever
' documents switch. On each selection change the handler sorts the first selected object into a
' case by block name or by XData application, reads steel or solid info from it, and for 3D blocks
' adds the remaining selected solids onto the first one. It then opens the matching palette page
' and, depending on two stored settings, highlights what was read.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Resources
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime
Imports System.IO

Imports System.Globalization
Imports vallavan.sxBasic
Imports vallavan.Mat_Bang_Dam.MarkupExtensions1
Imports vallavan.Mat_Bang_Dam.MarkupOverrides

Namespace Tao_Thep
Public Class MyPlugin
    Implements IExtensionApplication


    ''' <summary>
    ''' Filled once by GetKhoiInfos and sorted by LoaiKhoi. Inside Doc_ImpliedSelectionChanged a
    ''' local of the same name hides this field.
    ''' </summary>
    Public Shared KhoiInfos As New List(Of HinhKhoi3d.Khoi3d)
    ''' <summary>
    ''' Filled once by GetSteelInfos. The sort replaces the list with a new one, so any reference
    ''' taken before sorting still points at the unsorted list.
    ''' </summary>
    Public Shared SteelInfos As New List(Of SteelInfor)
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The resolver is hooked before the catalogues are built, so any assembly load those calls
    ''' trigger can already go through ResolveOfficeAssembly.
    ''' </summary>
    Sub Initialize() Implements IExtensionApplication.Initialize
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveOfficeAssembly

        Dim docs As DocumentCollection = Core.Application.DocumentManager
        GetSteelInfos()
        GetKhoiInfos()
        ' If no document is open at load time, nothing is attached here, and the DocumentActivated
        ' handler below covers documents opened later.
        If docs.MdiActiveDocument IsNot Nothing Then
            RemoveHandler docs.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged
            AddHandler docs.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged
        End If

        ' Removing before adding keeps a single subscription of the handler on the document, even
        ' when the same document is activated many times.
        AddHandler docs.DocumentActivated,
                Sub(s, e)
                    Dim d As DocumentCollection = Core.Application.DocumentManager
                    If d IsNot Nothing AndAlso d.MdiActiveDocument IsNot Nothing Then
                        RemoveHandler docs.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged
                        AddHandler docs.MdiActiveDocument.ImpliedSelectionChanged, AddressOf Doc_ImpliedSelectionChanged
                    End If

                End Sub



    End Sub

    ''' <summary>
    ''' Only the resolver is detached here. The selection and activation handlers stay attached.
    ''' </summary>
    Sub Terminate() Implements IExtensionApplication.Terminate
        ' Loại bỏ trình xử lý sự kiện khi chương trình kết thúc (nếu cần thiết)
        RemoveHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveOfficeAssembly
    End Sub
    ''' <summary>
    ''' Maps three simple assembly names: "sxCAD2015_2024" to this assembly, "CutSteelsxCAD" to a
    ''' loaded or on-disk "CutSteelsxCAD_NET10", and "office" to a fixed file path. Load exceptions
    ''' are swallowed and fall through to Nothing, which lets the runtime report the failed resolve
    ''' as usual.
    ''' </summary>
    Private Shared Function ResolveOfficeAssembly(ByVal sender As Object, ByVal args As ResolveEventArgs) As Assembly
        ' Parsing the full display name lets the comparisons below use only the simple name, so
        ' version, culture and key token are ignored.
        Dim searchedAssemblyName As New AssemblyName(args.Name)
        If searchedAssemblyName.Name = "sxCAD2015_2024" Then
            Return GetType(MyPlugin).Assembly
        End If
        If searchedAssemblyName.Name = "CutSteelsxCAD" Then
            Dim loadedAssemblies = AppDomain.CurrentDomain.GetAssemblies()
            ' An already loaded copy is reused before anything is read from disk.
            Dim assembly1 = loadedAssemblies.FirstOrDefault(Function(a) a.GetName().Name = "CutSteelsxCAD_NET10")
            If assembly1 IsNot Nothing Then Return assembly1

            ' Nếu chưa được tải, thực hiện load file dll cụ thể
            Try
                ' The DLL is expected in the same folder as this assembly.
                Dim dllPath = Path.Combine(Path.GetDirectoryName(GetType(MyPlugin).Assembly.Location), "CutSteelsxCAD_NET10.dll")
                Return [Assembly].LoadFrom(dllPath)
            Catch
            End Try
        End If

        If searchedAssemblyName.Name = "office" Then
            Dim dllPath = "C:\Windows\assembly\GAC_MSIL\office\15.0.0.0__71e9bce111e9429c\office.dll"
            ' The file's existence is checked first so a missing file returns Nothing quietly.
            If IO.File.Exists(dllPath) Then
                Try
                    Return [Assembly].LoadFrom(dllPath)
                Catch
                End Try
            End If
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Runs only while the list is empty, so repeated calls don't duplicate entries, though the
    ''' count is printed every time. Each bitmap resource whose key contains "TH_" becomes an entry,
    ''' and its Block is the key with every underscore turned into a dot, e.g. "TH_A_1" becomes
    ''' "TH.A.1".
    ''' </summary>
    Public Shared Sub GetSteelInfos()
        If SteelInfos.Count = 0 Then

            ' Access a specific ResourceSet for the current thread's culture
            Dim resources As ResourceSet = My.Resources.ResourceManager.GetResourceSet(CultureInfo.CurrentUICulture, True, True)
            ' An early return here also skips the count message.
            If resources Is Nothing Then Return

            ' Lấy các mục trong ResourceSet
            Dim otherIcons As New Dictionary(Of String, Bitmap)()
            Dim enumerator As IDictionaryEnumerator = resources.GetEnumerator()

            While enumerator.MoveNext()
                If TypeOf enumerator.Value Is Bitmap Then
                    If enumerator.Key.ToString.Contains("TH_") Then

                        SteelInfos.Add(New SteelInfor With {
                            .Key = enumerator.Key.ToString,
                            .Image = CType(enumerator.Value, Bitmap),
                            .Block = enumerator.Key.ToString.Replace("_", ".")})
                    Else
                        otherIcons.Add(enumerator.Key.ToString, CType(enumerator.Value, Bitmap))
                    End If
                End If

            End While
            ' Resource enumeration order isn't fixed, so entries are ordered by the number taken
            ' from the key. OrderBy is stable, so keys with equal numbers keep their enumeration
            ' order.
            SteelInfos = SteelInfos.OrderBy(Function(x) Maths.ToInt(Mat_Bang_Dam.StringExtensions.GetIncrement(x.Key), 0)).ToList
        End If
        EDs.Princ("SteelInfos: " & SteelInfos.Count)
    End Sub
    ''' <summary>
    ''' Same pattern as GetSteelInfos, for bitmaps whose key contains "K3D_". Replace removes every
    ''' occurrence of "K3D_", not only a leading one, so "K3D_Coc" becomes Block "Coc".
    ''' </summary>
    Public Shared Sub GetKhoiInfos()
        If KhoiInfos.Count = 0 Then

            ' Access a specific ResourceSet for the current thread's culture
            Dim resources As ResourceSet = My.Resources.ResourceManager.GetResourceSet(CultureInfo.CurrentUICulture, True, True)
            If resources Is Nothing Then Return

            ' Lấy các mục trong ResourceSet
            Dim otherIcons As New Dictionary(Of String, Bitmap)()
            Dim enumerator As IDictionaryEnumerator = resources.GetEnumerator()

            While enumerator.MoveNext()
                If TypeOf enumerator.Value Is Bitmap Then
                    If enumerator.Key.ToString.Contains("K3D_") Then

                        Dim khoi As New HinhKhoi3d.Khoi3d With {
                            .Image = CType(enumerator.Value, Bitmap),
                            .LoaiKhoi = HinhKhoi3d.Khoi3dType.KhongXacDinh,
                            .Block = enumerator.Key.ToString.Replace("K3D_", "")}
                        ' The block type is parsed from the remaining name, with KhongXacDinh
                        ' passed as the fallback.
                        khoi.LoaiKhoi = khoi.Block.ToEnum(HinhKhoi3d.Khoi3dType.KhongXacDinh)
                        KhoiInfos.Add(khoi)

                    Else
                        otherIcons.Add(enumerator.Key.ToString, CType(enumerator.Value, Bitmap))
                    End If
                End If

            End While
            ' Ordered by enum value. Stable ordering keeps resources of equal type in enumeration
            ' order.
            KhoiInfos = KhoiInfos.OrderBy(Function(x) x.LoaiKhoi).ToList
        End If
        EDs.Princ("KhoiInfos: " & KhoiInfos.Count)
    End Sub
    ''' <summary>
    ''' Both catch blocks catch only AutoCAD runtime exceptions. Any other exception type leaves the
    ''' event handler.
    ''' </summary>
    Private Shared Sub Doc_ImpliedSelectionChanged(sender As Object, e As EventArgs)
        Try

            Dim doc As Document = TryCast(sender, Document)
            If doc Is Nothing Then Return

            Dim selres As PromptSelectionResult = Nothing
            Try
                ' If SelectImplied throws, selres stays Nothing. AutoSF is still notified below,
                ' and the main block is skipped.
                selres = doc.Editor.SelectImplied()
                ' selection exists

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' No selection (not necessarily false, since exception can also
                ' occur when multiple objects are selected)
                EDs.Princ("Autodesk.AutoCAD.Runtime.Exception ee" & ex.Message)
            End Try
            Dim ok As Boolean = True

            AutoSF.OnSelectionChanged(doc, selres)
            '----------------đoạn code chọn object1----------------
            Try
                Dim thepInfor1 As SteelInfor = Nothing
                Dim bref1IDs As New ObjectId
                Dim steelInfors As New List(Of SteelInfor)
                Dim KhoiInfos As New List(Of HinhKhoi3d.Khoi3d)
                Dim KhoiInfo1 As HinhKhoi3d.Khoi3d = Nothing
                Dim idsKhoi As New List(Of ObjectId)
                ' Only selections of fewer than 100 objects with an OK status are processed.
                ' Larger pickfirst sets are ignored entirely.
                If selres IsNot Nothing AndAlso selres.Status = PromptStatus.OK _
                    AndAlso selres.Value.IsNN AndAlso selres.Value.Count < 100 Then
                    Dim ids As ObjectId() = selres.Value.GetObjectIds
                    ' Curves carrying the "MIVELIA.HK3.TCT" application are the candidates for
                    ' the object lying on a solid. The first one whose bounds' middle centre falls
                    ' inside the solid's bounds is taken.
                    Dim idsKhoi3d As List(Of ObjectId) = ED().SelectAll(0, "*POLYLINE", -3, 1001, "MIVELIA.HK3.TCT")
                    ' The first selected id drives the case analysis. Later ids are used only by
                    ' the THEP-LOAI branch and by the second pass below.
                    If ids.Length >= 1 Then
                        bref1IDs = ids.FirstOrDefault
                        Using doc.LockDocument
                            Using tr = Curs.Start(Nothing)
                                ' In GetObject, False skips erased objects and True forces opening
                                ' on locked layers, so objects on locked layers are still read.
                                Dim bref1 As Entity = TryCast(tr.GetObject(bref1IDs, OpenMode.ForRead, False, True), Entity)
                                Dim brefi1 = TryCast(bref1, BlockReference)
                                Dim cOrg = TryCast(bref1, Curve)
                                ' These clones belong to this transaction. The second pass clones
                                ' the same curves again in its own transaction.
                                Dim cIns = MIVELIA_Clone.MIVELIA.Clone(Of Curve)(idsKhoi3d, tr, Nothing)

                                '=======Đọc thông tin thép của Block 1
                                Dim vName1 As String = If(brefi1 IsNot Nothing, brefi1.RealName, Nothing)
                                ' Block names are tested in order, "TH.", then "BLOCK.TC", then
                                ' "THEP-LOAI", and the first match wins.
                                If brefi1 IsNot Nothing Then
                                    If vName1.Any("TH.") Then
                                        bref1IDs = brefi1.ObjectId
                                        Dim vthep As SteelInfor = vallavan.Tao_Thep.SteelInfor.ReadFrom(brefi1)
                                        thepInfor1 = If(vName1.Any("TH."), New SteelInfor(brefi1, vthep.CauKien), New SteelInfor(brefi1, vthep.CauKien, "1", vName1))

                                        EDs.Princ("Found st=" & thepInfor1.CauKien & " " & thepInfor1.Block & " " & thepInfor1.Key)
                                    ElseIf vName1.Any("BLOCK.TC") Then
                                        bref1IDs = brefi1.ObjectId
                                        thepInfor1 = SteelInfor.ReadFrom(brefi1)

                                    ElseIf vName1.Any("THEP-LOAI") Then
                                        ' THEP-LOAI references are edited rather than read. Every
                                        ' further selected reference with that name joins the
                                        ' list, and palette page 3 opens. thepInfor1 stays Nothing
                                        ' here, so the steel palette step below doesn't run.
                                        Dim blocksEdit As New List(Of ObjectId)
                                        blocksEdit.Add(brefi1.ObjectId)
                                        If ids.Length > 1 Then
                                            For Each item As ObjectId In ids.Skip(1)
                                                Dim ent1 As Entity = TryCast(tr.GetObject(item, OpenMode.ForRead, False, True), Entity)
                                                Dim bref2 = TryCast(ent1, BlockReference)
                                                If bref2 IsNot Nothing Then
                                                    Dim v2Name = bref2.RealName
                                                    If v2Name.Any("THEP-LOAI") Then
                                                        blocksEdit.Add(bref2.ObjectId)
                                                    End If
                                                End If
                                            Next
                                        End If
                                        If MyCommands._EditThepBlockWPF Is Nothing Then MyCommands._EditThepBlockWPF = New EditThepBlockWPF
                                        MyCommands.ShowFGCPaletteSet()
                                        MyCommands.t1palette.Activate(3)
                                        ' One block goes to the single-block editor and several go
                                        ' to the multi-block editor.
                                        If blocksEdit.Count = 1 Then
                                            MyCommands._EditThepBlockWPF.LoadBlockInfo(blocksEdit(0))
                                        Else
                                            MyCommands._EditThepBlockWPF.LoadMultiBlockInfo(blocksEdit)

                                        End If
                                    End If

                                ElseIf cOrg.IsNN Then
                                    '=========Đọc thông tin ván khuôn hay khối 3d của cọc,đầm,dầm,bản
                                    If bref1.GetXDataForApplication("MIVELIA.VHH.TTH") IsNot Nothing Then

                                        ' "MIVELIA.VHH.TTH" XData marks formwork curves, read as
                                        ' steel info. "MIVELIA.HK3.TTH" marks 3D solid outlines.
                                        thepInfor1 = SteelInfor.ReadFrom(cOrg)
                                    ElseIf bref1.GetXDataForApplication("MIVELIA.HK3.TTH") IsNot Nothing Then
                                        ' Picks the first cloned curve whose bounds' middle centre
                                        ' lies inside the selected curve's bounds. If none does,
                                        ' objOnDam is Nothing.
                                        Dim objOnDam = cIns.FirstOrDefault(Function(x) x.Bounds.Value.MiddleCenter.Inside(cOrg.Bounds.Value))
                                        Dim khoiin = HinhKhoi3d.Khoi3d.ReadFrom(cOrg, objOnDam, True, True)
                                        If Not String.IsNullOrEmpty(khoiin.Block) Then
                                            ' The first valid 3D block read becomes the total that
                                            ' later solids are added to.
                                            If KhoiInfo1 Is Nothing Then
                                                KhoiInfo1 = khoiin
                                            End If
                                            KhoiInfos.Add(HinhKhoi3d.Khoi3d.ReadFrom(cOrg, objOnDam, True, True))
                                            idsKhoi.Add(cOrg.ObjectId)
                                        End If

                                    End If
                                Else
                                    ' Anything that is neither a block reference nor a curve
                                    ' clears the id, which keeps the steel palette closed.
                                    bref1IDs = ObjectId.Null
                                End If

                                ' Only reads happen in this transaction. Committing just ends it.
                                tr.Commit()
                            End Using
                        End Using

                        If thepInfor1.IsNN AndAlso Not String.IsNullOrEmpty(thepInfor1.Block) Then
                            steelInfors.Add(thepInfor1)
                        End If
                        ' The second pass runs only when the first object produced a 3D block.
                        ' Non-curve ids are skipped, VHH curves add steel entries, and HK3 curves
                        ' add their volume and formwork onto KhoiInfo1. For example, volumes of
                        ' 2.5 and 1.5 give a KhoiInfo1.Volumn of 4.0 in the palette.
                        If ids.Length > 1 AndAlso ids.Length < 1000 AndAlso KhoiInfo1.IsNN Then
                            Using doc.LockDocument

                                Using tr = Curs.Start(Nothing)
                                    Dim cs0 = MIVELIA_Clone.MIVELIA.Clone(Of Curve)(idsKhoi3d, tr, Nothing)
                                    For Each _Id As ObjectId In ids.Skip(1)
                                        Dim bref1 As Entity = TryCast(tr.GetObject(_Id, OpenMode.ForRead, False, True), Entity)
                                        Dim cOrg = TryCast(bref1, Curve)
                                        If cOrg.IsNN Then
                                            If bref1.GetXDataForApplication("MIVELIA.VHH.TTH") IsNot Nothing Then
                                                Dim thepInfor2 As SteelInfor = SteelInfor.ReadFrom(cOrg)
                                                If Not String.IsNullOrEmpty(thepInfor2.Block) Then
                                                    steelInfors.Add(thepInfor2)

                                                End If
                                            ElseIf bref1.GetXDataForApplication("MIVELIA.HK3.TTH") IsNot Nothing Then
                                                Dim objOnDam = cs0.FirstOrDefault(Function(x) x.Bounds.Value.MiddleCenter.Inside(cOrg.Bounds.Value))
                                                Dim khoiin = HinhKhoi3d.Khoi3d.ReadFrom(cOrg, objOnDam, True, True)
                                                If Not String.IsNullOrEmpty(khoiin.Block) Then
                                                    KhoiInfo1.Volumn += khoiin.Volumn
                                                    KhoiInfo1.VanKhuon += khoiin.VanKhuon
                                                    KhoiInfos.Add(khoiin)
                                                    idsKhoi.Add(cOrg.ObjectId)
                                                End If
                                            End If
                                        End If
                                    Next
                                    tr.Commit()
                                End Using
                            End Using
                        End If

                        ' The two strings are concatenated, so a non-empty Block or a non-empty SH
                        ' is enough to open the steel palette on page 0.
                        If bref1IDs <> ObjectId.Null AndAlso thepInfor1.IsNN AndAlso Not String.IsNullOrEmpty(thepInfor1.Block + thepInfor1.SH) Then
                            If MyCommands._TaoThepWPF Is Nothing Then MyCommands._TaoThepWPF = New TaoThepWPF
                            MyCommands._TaoThepWPF.ReadSteel(thepInfor1)

                            MyCommands._TaoThepWPF.ObjectId = bref1IDs
                            MyCommands.ShowFGCPaletteSet()
                            MyCommands.t1palette.Activate(0)
                        End If
                        ' The block palette (page 2) receives the summed KhoiInfo1 and every
                        ' contributing curve id.
                        If idsKhoi.Count > 0 Then
                            If MyCommands._TaoKhoiWPF Is Nothing Then MyCommands._TaoKhoiWPF = New TaoKhoiWPF
                            MyCommands._TaoKhoiWPF.ReadSteel(KhoiInfo1)
                            MyCommands._TaoKhoiWPF.IDS = idsKhoi

                            MyCommands.ShowFGCPaletteSet()
                            MyCommands.t1palette.Activate(2)
                        End If
                        ' Setting names are crossed: KieuHienThiKhoi reads "CcoHienthithep" and
                        ' gates steel highlighting, while KieuHienThiThep reads "CcoHienthikhoi"
                        ' and gates block highlighting. Both default to False when the setting is
                        ' absent.
                        Dim KieuHienThiKhoi As Boolean = CBool(GetSetting("SXCAD.TKT", "TaoThepWPF", "CcoHienthithep", CStr(False)))
                        Dim KieuHienThiThep As Boolean = CBool(GetSetting("SXCAD.TKT", "TaoKhoiWPF", "CcoHienthikhoi", CStr(False)))
                        ' Earlier markup is cleared whenever anything was read, even if both
                        ' highlight settings are off.
                        If KhoiInfos.Count + steelInfors.Count > 0 Then ClearMarkup(ED)
                        If KhoiInfos.Count > 0 AndAlso KieuHienThiThep Then
                            Dim SetObjhighlightKhoi As New List(Of Entity)
                            For Each item In KhoiInfos
                                SetObjhighlightKhoi.Add(item.GetMarkup)
                            Next
                            ' Block outlines get highlight colour 150, removed at the next
                            ' command.
                            If SetObjhighlightKhoi.Count > 0 Then MarkupColor(SetObjhighlightKhoi, 150, MarkupHow.Highlight, ClearWhen.AnyCommand)
                        End If
                        If steelInfors.Count > 0 AndAlso KieuHienThiKhoi Then
                            'Here, the selected entities are highlighted with the color specified in the call:
                            Dim SetObjhighlightSteel As New List(Of Entity)
                            For Each item In steelInfors
                                SetObjhighlightSteel.Add(item.GetMarkup)
                            Next
                            ' Steel markup uses the same colour and the same clearing rule as the
                            ' block markup.
                            If SetObjhighlightSteel.Count > 0 Then MarkupColor(SetObjhighlightSteel, 150, MarkupHow.Highlight, ClearWhen.AnyCommand)
                        End If

                    Else
                        ' Reached when an OK selection returned no ids. Only the count is printed.
                        EDs.Princ("ids=" & ids.Length)
                    End If

                End If
            Catch ae As Autodesk.AutoCAD.Runtime.Exception
                ' The error is logged and swallowed, so an AutoCAD exception in one selection
                ' event doesn't stop later events.
                WriteLine("Loi thoat su kien Tao_Thep1 sxCad: " & ae.ToString)
            End Try
            '----------------------------------------------------------
        Catch ayex As Autodesk.AutoCAD.Runtime.Exception
            ' Catches AutoCAD exceptions from before the inner block, such as from AutoSF.
            WriteLine("Loi thoat su kien Tao_Thep2 sxCad: " & ayex.ToString)
        End Try
    End Sub

End Class
End Namespace

' Code-behind for a WPF palette in AutoCAD that edits one steel-bar record (SteelInfor) through
' textboxes, recomputes its rounded length into DAI from the visible dimension fields according to
' the record's block, and pushes the record into drawing entities. On load, the control's settings
' are handed to PaletteUtils, the caotextghichu text is synced through CaoTextSync, and
' CurrentSteel is chosen from MyPlugin.SteelInfos by the registry "Selected" value; SetImage then
' shows that record's picture and shows or hides fields using BlockTH. ReadSteel and ReadSteel1
' fill the fields while FreeCalculate is raised, so the TextChanged-driven Calculate leaves DAI
' alone, and WriteSteel copies the fields back before each insert, save, delete or draw action.
' Those actions work on the entity in the public ObjectId, which is set from outside. Most other
' buttons only queue AutoCAD commands, and a few methods are themselves registered commands.
Imports System.Linq
Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.ApplicationServices.Core
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.Vbe
Imports vallavan.Shop_Thep_Dam
Imports vallavan.sxBasic
Imports sxcad.app_MBD
Imports CutSteel
Imports vallavan.Mat_Bang_Dam

Namespace Tao_Thep

''' <summary>
''' Palette control: fields hold the text of CurrentSteel, and button handlers either act on the
''' drawing directly or queue a command string.
''' </summary>
Public Class TaoThepWPF
    ''' <summary>
    ''' Record shown in the form; insert, save, delete and draw handlers dereference it without a
    ''' null check, so they need a selection to have been made first.
    ''' </summary>
    Public Property CurrentSteel As SteelInfor

    ''' <summary>
    ''' Dimension textboxes whose visibility follows the block and whose edits trigger Calculate;
    ''' replaced with the real controls in UserControl_Initialized.
    ''' </summary>
    Private VisibleTextbox As List(Of TextBox) = New List(Of TextBox)

    ''' <summary>
    ''' Target entity for add, save and delete; it is assigned by other code, and while it is Null
    ''' those three handlers do nothing.
    ''' </summary>
    Public ObjectId As ObjectId = ObjectId.Null

    ''' <summary>
    ''' While True, Calculate returns 0 without touching DAI; raised for the duration of ReadSteel
    ''' and ReadSteel1.
    ''' </summary>
    Private FreeCalculate As Boolean = False

    ''' <summary>
    ''' Parses caotextghichu; any text that Double.TryParse rejects under the current culture, such
    ''' as an empty box, yields 150.
    ''' </summary>
    Public ReadOnly Property GhiChu As Double
        Get
            Dim ret As Double
            If Double.TryParse(caotextghichu.Text, ret) Then Return ret
            Return 150
        End Get
    End Property

    ''' <summary>
    ''' Runs before Loaded, so the lists and handlers exist before any record is read into the
    ''' fields.
    ''' </summary>
    Private Sub UserControl_Initialized(sender As Object, e As EventArgs)
        ' Offers 1 to 20 as counts; WriteSteel multiplies SL1 by this value to get SLA.
        SoluongCK.ItemsSource = New List(Of Integer) From {1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20}
        VisibleTextbox = New List(Of TextBox) From {L1, L2, L3, L4, L5, L6, L7, D, R, M, SV, Buoc}
        ' Rounding choices, with index 0 (value 0) preselected.
        LamtronL.ItemsSource = New List(Of Integer) From {0, 5, 10, 50, 100}
        LamtronL.SelectedIndex = 0
        ' DAI is not in this list, so Calculate writing DAI does not fire Calculate again.
        For Each t In VisibleTextbox
            AddHandler t.TextChanged, AddressOf Calculate
        Next
    End Sub

    ''' <summary>
    ''' Loaded: register the controls for persisted settings, sync caotextghichu, pick the starting
    ''' record and show it.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        Dim templist = New List(Of UIElement)
        templist.Add(TenCK)
        templist.Add(SoluongCK)
        templist.Add(SH)
        templist.Add(DK)
        templist.Add(SL1)
        templist.Add(DAI)
        templist.Add(L1)
        templist.Add(L2)
        templist.Add(L3)
        templist.Add(L4)
        templist.Add(L5)
        templist.Add(L6)
        templist.Add(L7)
        templist.Add(D)
        templist.Add(R)
        templist.Add(M)
        templist.Add(SV)
        templist.Add(Buoc)
        templist.Add(caotextghichu)
        templist.Add(CcoHienthithep)
        templist.Add(LamtronL)
        ' The caotextghichu sync runs after this call, so a shared value overrides any text this
        ' call puts into that box.
        Call Mat_Bang_Dam.PaletteUtils.AssignSaveAndGetSettings(templist, "SXCAD.TKT", Me.[GetType]().Name)

        '== Đồng bộ Cao text trên toàn bộ palette & formWPF==
        Dim _gv_chung = CaoTextSync.LayChung
        ' If another palette already published a value, adopt it; otherwise publish this box's
        ' value so others start from it.
        If Not String.IsNullOrEmpty(_gv_chung) Then
            caotextghichu.Text = _gv_chung
        Else
            CaoTextSync.LuuChung(caotextghichu.Text)
        End If
        ' Attached only after the initial assignment above, so loading does not itself send a
        ' change notification.
        AddHandler caotextghichu.TextChanged,
          Sub(s1, e1)
              CaoTextSync.OnChanged(caotextghichu.Text, False)
          End Sub
        '== end==

        Dim setting = GetSetting("ByDemands\IXSATOR\TaoThep", "TTH", "Selected", "")
        ' Picks the catalog entry whose Key equals the stored selection, else the first entry;
        ' with an empty catalog this gives Nothing and SetImage only logs.
        CurrentSteel = If(MyPlugin.SteelInfos.Any(Function(x) x.Key = setting),
            MyPlugin.SteelInfos.FirstOrDefault(Function(x) x.Key = setting),
            MyPlugin.SteelInfos.FirstOrDefault())
        SetImage()
        ' Repeated here because SetImage returns early when the record has no image, which would
        ' otherwise leave field visibility unset.
        If CurrentSteel IsNot Nothing AndAlso BlockTH.ContainsKey(CurrentSteel.Block) Then
            Dim list = BlockTH(CurrentSteel.Block)
            For Each tb In VisibleTextbox
                tb.Visibility = If(list.Contains(tb.Name), System.Windows.Visibility.Visible, System.Windows.Visibility.Hidden)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads every stored field of a record into the form; Buoc, SV and caotextghichu keep their
    ''' current text.
    ''' </summary>
    Public Sub ReadSteel(steel As SteelInfor)
        ' Suppresses Calculate while the dimension boxes change one by one, so the stored DAI is
        ' shown rather than a recomputed one.
        FreeCalculate = True
        TenCK.Text = steel.CauKien
        ' Count of members = SLA / SL1 when SL1 is positive, else 1, printed with no decimals;
        ' e.g. SLA 24 and SL1 6 give "4", and 25 and 6 give "4".
        SoluongCK.Text = If(steel.SL1.ToInt(0) > 0, (steel.SLA.ToInt(0) / steel.SL1.ToInt(0)), 1).ToString("0")
        SH.Text = steel.SH
        DK.Text = steel.DK
        DAI.Text = steel.DAI
        SL1.Text = steel.SL1
        L1.Text = steel.L1
        L2.Text = steel.L2
        L3.Text = steel.L3
        L4.Text = steel.L4
        L5.Text = steel.L5
        L6.Text = steel.L6
        L7.Text = steel.L7
        D.Text = steel.D
        R.Text = steel.R
        M.Text = steel.M
        A.Text = steel.A
        CurrentSteel = steel

        ' Logs only when the stored registry selection matches some catalog key; it does not
        ' compare that selection with steel.Key.
        If MyPlugin.SteelInfos.Any(Function(x) x.Key = GetSetting("ByDemands\IXSATOR\TaoThep", "TTH", "Selected", "")) Then
            EDs.Princ("ReadSteel: " & steel.Key, "")
        End If
        SetImage()
        FreeCalculate = False
    End Sub

    ''' <summary>
    ''' Lighter variant: only DAI and the dimension fields are refreshed, while TenCK, SH, DK, SL1,
    ''' SoluongCK and A keep their text.
    ''' </summary>
    Public Sub ReadSteel1(steel As SteelInfor)
        FreeCalculate = True
        DAI.Text = steel.DAI
        L1.Text = steel.L1
        L2.Text = steel.L2
        L3.Text = steel.L3
        L4.Text = steel.L4
        L5.Text = steel.L5
        L6.Text = steel.L6
        L7.Text = steel.L7
        D.Text = steel.D
        R.Text = steel.R
        M.Text = steel.M
        CurrentSteel = steel

        If MyPlugin.SteelInfos.Any(Function(x) x.Key = GetSetting("ByDemands\IXSATOR\TaoThep", "TTH", "Selected", "")) Then
            EDs.Princ("ReadSteel: " & steel.Key, "")
        End If
        SetImage()
        FreeCalculate = False
    End Sub

    ''' <summary>
    ''' Copies the form back into a record; every caller here passes CurrentSteel itself, so the
    ''' identity copy below is a self-assignment in practice.
    ''' </summary>
    Public Sub WriteSteel(steel As SteelInfor)
        If CurrentSteel IsNot Nothing Then
            ' Block, Key and Image stay tied to the chosen catalog entry, and Name is set to the
            ' Key.
            steel.Block = CurrentSteel.Block
            steel.Key = CurrentSteel.Key
            steel.Image = CurrentSteel.Image
            steel.Name = CurrentSteel.Key
        End If
        steel.CauKien = TenCK.Text
        steel.SH = SH.Text
        steel.DK = DK.Text
        ' SL1 is stored normalized, and SLA is that value times the integer in SoluongCK (0 if not
        ' numeric); e.g. 6 and "4" give "24", which ReadSteel turns back into 4.
        steel.SL1 = ChenThepWPF.XuLyGiaTri(SL1.Text)
        steel.SLA = (ChenThepWPF.XuLyGiaTri(SL1.Text) * SoluongCK.Text.ToInt(0)).ToString()
        steel.DAI = DAI.Text
        steel.L1 = L1.Text
        steel.L2 = L2.Text
        steel.L3 = L3.Text
        steel.L4 = L4.Text
        steel.L5 = L5.Text
        steel.L6 = L6.Text
        steel.L7 = L7.Text
        steel.Buoc = Buoc.Text
        steel.D = D.Text
        ' H is cleared on every write.
        steel.H = ""
        steel.R = R.Text
        steel.M = M.Text
        steel.A = A.Text
        steel.SV = SV.Text
    End Sub

    ''' <summary>
    ''' Shows the record's picture on bChonThep and sets field visibility for its block; logs and
    ''' stops when there is no record or no image.
    ''' </summary>
    Private Sub SetImage()
        If CurrentSteel Is Nothing Then
            EDs.WriteLine("CurrentSteel=null", "")
            Return
        End If

        ' A record without a Key gets one from its block name, e.g. "TH.3" becomes "TH_3".
        If String.IsNullOrEmpty(CurrentSteel.Key) Then CurrentSteel.Key = CurrentSteel.Block.Replace(".", "_")


        ' The picture always comes from the catalog entry with the same Key when one exists,
        ' replacing the record's own image.
        If MyPlugin.SteelInfos.Any(Function(x) x.Key = CurrentSteel.Key) Then
            CurrentSteel.Image = MyPlugin.SteelInfos.FirstOrDefault(Function(x) x.Key = CurrentSteel.Key).Image
        End If

        If CurrentSteel.Image Is Nothing Then
            EDs.WriteLine("CurrentSteel.Image=null", "")
            Return
        End If
        Dim image = New System.Windows.Controls.Image()
        image.Source = Extras.ToImageSource(CurrentSteel.Image)
        ' Fill stretches the picture to the button without keeping its aspect ratio.
        image.Stretch = Media.Stretch.Fill
        bChonThep.Content = image
        If CurrentSteel IsNot Nothing Then
            EDs.WriteLine("CurrentSteel.Bloce=" & CurrentSteel.Block, "")
            ' Fields named in the block's BlockTH list are shown and the rest Hidden, which keeps
            ' their layout space; blocks missing from BlockTH leave visibility as it was.
            If BlockTH.ContainsKey(CurrentSteel.Block) Then
                Dim list = BlockTH(CurrentSteel.Block)
                For Each tb In VisibleTextbox
                    tb.Visibility = If(list.Contains(tb.Name), System.Windows.Visibility.Visible, System.Windows.Visibility.Hidden)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Length estimate: start from SumVis for the block and the dimension boxes, adjust per block
    ''' below, then write the result rounded to tens into DAI.
    ''' </summary>
    Public Function Calculate() As Double
        If FreeCalculate OrElse CurrentSteel Is Nothing Then Return 0

        Dim key = CurrentSteel.Block
        Dim t = SumVis(key, VisibleTextbox)

        ' Matching is on the upper-cased block name, and the first Case that lists a name is the
        ' one used; blocks not listed keep the SumVis result.
        Select Case key.ToUpper()
            Case "TH.3", "TH.8", "TH.20", "TH.23", "TH.26", "TH.27", "TH.31", "TH.32", "TH.52", "TH.58"
                t += M.Text.ToDouble(0)
            Case "TH.11"
                t += L1.Text.ToDouble(0)
            Case "TH.12"
                t += M.Text.ToDouble(0)
            Case "TH.13"
                t += L2.Text.ToDouble(0) + M.Text.ToDouble(0)
            Case "TH.14"
                t *= 2
            Case "TH.15"
                t += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
            Case "TH.16"
                ' TH.16 replaces the sum instead of adding to it; e.g. D 200 and M 50 give 628 +
                ' 100 = 728.
                t = D.Text.ToDouble(0) * 3.14 + 2 * M.Text.ToDouble(0)
            Case "TH.22"
                t += L3.Text.ToDouble(0)
            Case "TH.24"
                t += L1.Text.ToDouble(0)
            Case "TH.28"
                t += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
            Case "TH.29"
                t *= 2
            Case "TH.30"
                t += 3 * L1.Text.ToDouble(0) + M.Text.ToDouble(0)
            Case "TH.33"
                ' The sum is counted twice here: t 500 and R 100 give 500 + 500 + 114 = 1114.
                t += t + 1.14 * R.Text.ToDouble(0)
            Case "TH.34"
                t += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
            Case "TH.35"
                t += L1.Text.ToDouble(0) + M.Text.ToDouble(0)
            Case "TH.36"
                t += L2.Text.ToDouble(0) + M.Text.ToDouble(0)
            Case "TH.38"
                t += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
            Case "TH.41"
                t += t + 1.14 * R.Text.ToDouble(0)
            Case "TH.42"
                t += L1.Text.ToDouble(0)
            Case "TH.43"
                t += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
            Case "TH.52"
                t += M.Text.ToDouble(0)
            Case "TH.101"
                t += L1.Text.ToDouble(0) + L2.Text.ToDouble(0)
            Case "TH.104"
                t += M.Text.ToDouble(0)
        End Select

        ' Rounds to the nearest 10: t 1234 gives 123.4, then 123, then "1230"; a zero or negative
        ' result leaves DAI unchanged and is only logged.
        If t > 0 Then
            DAI.Text = (10 * Round(t * 0.1, 0)).ToString
        Else
            EDs.WriteLine("t=" & t, "")
        End If

        Return t
    End Function

    ''' <summary>
    ''' Opens the type chooser; after OK the record is re-picked from the stored selection with the
    ''' same first-entry fallback as Loaded, and the fields are not refilled.
    ''' </summary>
    Private Sub bChonThep_Click(sender As Object, e As RoutedEventArgs)
        Dim frm As New ChonLoaiThepFrm
        Dim result As System.Windows.Forms.DialogResult = frm.ShowDialog()
        If result = System.Windows.Forms.DialogResult.OK AndAlso MyPlugin.SteelInfos.Any() Then
            Dim setting = GetSetting("ByDemands\IXSATOR\TaoThep", "TTH", "Selected", "")
            EDs.WriteLine("key=" & setting & MyPlugin.SteelInfos.Any(Function(x) x.Key = setting), "")
            CurrentSteel = If(MyPlugin.SteelInfos.Any(Function(x) x.Key = setting),
                MyPlugin.SteelInfos.FirstOrDefault(Function(x) x.Key = setting),
                MyPlugin.SteelInfos.FirstOrDefault())
            SetImage()
        End If
    End Sub

    Private Sub bAddThep_Click(sender As Object, e As RoutedEventArgs)
        ' No target, an erased target, or one whose class name StringExtensions.Any matches
        ' against "LINE" stops the insert.
        If ObjectId = ObjectId.Null OrElse ObjectId.IsErased OrElse StringExtensions.Any(ObjectId.ObjectClass.Name, "LINE") Then
            Exit Sub
        End If
        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        ' The form must be written and converted before SaveTo below, or the new block would carry
        ' the previous values.
        WriteSteel(CurrentSteel)
        CurrentSteel.Convert()
        Using doc.LockDocument()
            Dim Db As Database = doc.Database
            Using tr As Transaction = Db.TransactionManager.StartTransaction()
                ' Only block references are handled; for any other entity nothing is inserted, yet
                ' the transaction still commits.
                Dim ent = TryCast(tr.GetObject(Me.ObjectId, OpenMode.ForWrite), Entity)
                Dim br = TryCast(ent, BlockReference)
                If br IsNot Nothing Then
                    Dim Btr = TryCast(tr.GetObject(Db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)

                    Dim pointbr = br.Position
                    ' Collects the cau kien blocks around the selected reference; one of them is
                    ' later shifted to make room.
                    Dim cknay As List(Of BlockCauKien) = GetCaukiens(pointbr, tr)
                    Dim ckn = New DBObjectCollection()

                    Dim hbr = GetHeight(br, "")

                    ' If the block definition is missing, Khoi_Tao_sxcad is run and the lookup
                    ' retried once; a second miss shows the "Not found" message.
                    Dim bid As ObjectId = Tbls.Search(Db, CurrentSteel.Block, Tbls.TBType.Block)
                    If bid = ObjectId.Null Then
                        Call mdl_setup_sxcad.Khoi_Tao_sxcad()
                        bid = Tbls.Search(Db, CurrentSteel.Block, Tbls.TBType.Block)
                    End If
                    If bid <> ObjectId.Null Then
                        ' The new reference sits directly below the selected one, offset down by
                        ' the selected reference's height.
                        Dim newbr = New BlockReference(Coords.Move(br.Position, 0, -hbr, 0), bid)
                        newbr.ToDatabase(tr, Btr)
                        Tbls.SetLayer(newbr, mdl_setup_sxcad.LA_DUT())
                        CurrentSteel.SaveTo(newbr)
                        ' Each attribute gets the record property named by its tag, or an empty
                        ' string when that property is Nothing.
                        Dim attrs = newbr.Initial(tr, Nothing)
                        Dim newheight = hbr + GetHeight(newbr, CurrentSteel.Block)
                        For Each atr In attrs
                            Dim val = CurrentSteel.GetProperty(atr.Tag)
                            atr.TextString = If(val Is Nothing, "", val.ToString())
                        Next


                        ' When the new block adds under 0.1 of height, nothing is moved; e.g. hbr
                        ' 300 and newheight 550 shift the content below down by 250.
                        If Not (Eq(newheight, hbr, 0.1)) Then
                            Dim delta = newheight - hbr
                            ' The owning cau kien is the first whose X extents, and Y extents
                            ' lowered by 1, contain the selected position according to
                            ' Maths.Inside.
                            Dim ck = cknay.FirstOrDefault(Function(x) Tao_Thep.Maths.Inside(pointbr.X, x.Extents3d.MinPoint.X, x.Extents3d.MaxPoint.X) AndAlso Tao_Thep.Maths.Inside(pointbr.Y, x.Extents3d.MinPoint.Y - 1, x.Extents3d.MaxPoint.Y - 1))
                            Dim matxa = Matrix3d.Displacement(New Vector3d(0, -delta, 0))
                            If ck IsNot Nothing Then
                                ' A line level with the selected block is cloned, so a copy
                                ' remains at the old level when the originals are shifted below;
                                ' if there is none, a 1740-long marker line with xdata is added.
                                Dim line = ck.Lines.FirstOrDefault(Function(x) Eq(x.StartPoint.Y, br.Position.Y, 0.1))
                                If line IsNot Nothing Then
                                    line = TryCast(line.Clone(), Curve)
                                    line.ToDatabase(tr, Btr)
                                Else
                                    Dim xline = New Line(newbr.Position, New Point3d(newbr.Position.X + 1740, newbr.Position.Y, 0))
                                    Tbls.SetLayer(xline, mdl_setup_sxcad.LA_BT())
                                    xline.ToDatabase(tr, Btr)
                                    Xdatas.AddXdata(xline, "MIVELIA.VHH.TTH.BDCK", "B.BangDauCK")
                                End If

                                ' Bars strictly more than 1 below the selected block and at the
                                ' same X (within 0.1) move down by delta.
                                Dim theps = ck.Theps.Where(Function(x) x.Position.Y < br.Position.Y - 1 AndAlso Eq(x.Position.X, br.Position.X, 0.1))
                                For Each thep In theps
                                    thep.TransformBy(matxa)
                                Next
                                ' Lines starting below the selected block's Y + 1 at the same X
                                ' move by the same displacement.
                                Dim lines = ck.Lines.Where(Function(x) x.StartPoint.Y < br.Position.Y + 1 AndAlso Eq(x.StartPoint.X, br.Position.X, 0.1))
                                For Each thep In lines
                                    thep.TransformBy(matxa)
                                Next

                                ' Blocks below this cau kien are handed the same displacement.
                                ck.FitBelowCaukien(cknay, matxa)

                                ' The cau kien's Height property grows by delta, so its recorded
                                ' size matches the shifted content.
                                ck.BlockReference.SetPros("Height", ck.BlockReference.DoubleProperty("Height", 0) + delta)
                            End If
                        End If
                    Else
                        MessageBox.Show("Not found: " & CurrentSteel.Block)
                    End If

                End If


                tr.Commit()
            End Using
        End Using
    End Sub

    Private Sub bThongKe_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        ' The "_." prefix asks AutoCAD for the global, built-in command and the trailing space
        ' acts as Enter; the command runs after this handler returns.
        doc.SendStringToExecute("_.TKTHEP_SXCAD ", False, False, False)
    End Sub
    Private Sub bToExcel_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.XBE_SXCAD ", False, False, False)
    End Sub
    ''' <summary>
    ''' Command form of the Excel export: when Kiem_Tra_Ban_Quyen99 returns False, the Active_main
    ''' dialog is shown modally and nothing is exported.
    ''' </summary>
    <CommandMethod("XBE_SXCAD")>
    Public Sub EX_BTK_to_EXCEL()

        Dim dlg As New Active_main
        If dlg.Kiem_Tra_Ban_Quyen99() = False Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(dlg)
            Exit Sub
        Else
            Call MyCommands.BlockTable_To_Excel_TK_Block()

            Dim oEditor As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
            oEditor.WriteMessage(vbLf + "sxCAD chúc bạn làm việc hiệu quả *_*")
        End If

    End Sub
    ''' <summary>
    ''' Calls TaoGhiChu_DUOI directly from the palette, without queuing a command.
    ''' </summary>
    Private Sub bGhiChu_Click(sender As Object, e As RoutedEventArgs)
        Call TaoThepVoids.TaoGhiChu_DUOI()
    End Sub

    Private Sub btn_Chuyen_BTK_thep_to_sxcad_Click(sender As Object, e As RoutedEventArgs)

        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.GARNOVO_SXCAD ", False, False, False)

    End Sub

    ''' <summary>
    ''' Command entry for the same TaoGhiChu_DUOI routine as bGhiChu.
    ''' </summary>
    <CommandMethod("TKH_SXCAD")>
    Public Sub Tao_ghi_chu()
        Call TaoThepVoids.TaoGhiChu_DUOI
    End Sub

    Private Sub bDeleteThep_Click(sender As Object, e As RoutedEventArgs)

        If ObjectId = ObjectId.Null Or ObjectId.IsErased Then
            Exit Sub
        End If
        ' Any answer other than Yes, including Cancel, aborts before the record is touched.
        If MessageBox.Show("Bạn có muốn xóa thanh thép: " & SH.Text & " Chiều dài: " & DAI.Text & " hay không?", "sxCAD | Thống kê thép | www.altarix.com", MessageBoxButton.YesNoCancel) <> MessageBoxResult.Yes Then Exit Sub
        ' Writing and converting first hands TaoThepVoids the form's current values along with the
        ' entity to delete.
        WriteSteel(CurrentSteel)
        CurrentSteel.Convert()
        Call TaoThepVoids.bDeleteThep_Click(ObjectId)
    End Sub

    Private Sub bSaveSteel_Click(sender As Object, e As RoutedEventArgs)
        ' Runs before the target check, so setup happens even when there is no entity to save to.
        Call mdl_setup_sxcad.Khoi_Tao_sxcad()
        If ObjectId = ObjectId.Null OrElse ObjectId.IsErased Then
            Exit Sub
        End If
        WriteSteel(CurrentSteel)
        CurrentSteel.Convert()
        Call TaoThepVoids.SaveSteel_Click(CurrentSteel, ObjectId)

    End Sub

    Private Sub bSelectSteel_Click(sender As Object, e As RoutedEventArgs)
        Call TaoThepVoids.Tao_Thep_Tu_Polyline(Me)
    End Sub

    Private Sub btn_TongHopThep_Click(sender As Object, e As RoutedEventArgs) Handles btn_TongHopThep.Click
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.THT_SXCAD ", False, False, False)

    End Sub

    Private Sub btn_Thog_ke_thep_gan_Click(sender As Object, e As RoutedEventArgs) Handles btn_Thog_ke_thep_gan.Click
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.XTK_SXCAD ", False, False, False)

    End Sub

    ''' <summary>
    ''' Draws the record as a free curve, lets the user place it, stores it with MB xdata and
    ''' attaches the record.
    ''' </summary>
    Private Sub bDrawThep_Click(sender As Object, e As RoutedEventArgs)
        WriteSteel(CurrentSteel)

        ' Only a message: execution continues, and a Nothing from DrawCurve then ends the method.
        If Not SteelInfor.SupportSteelDrawing.contains(CurrentSteel.Block) Then
            MsgBox("Không hỗ trợ loại thép hiện hành " & CurrentSteel.Block, MsgBoxStyle.Information, "sxCAD | Thống kê thép | www.altarix.com")
        End If

        ' Setup is wrapped in a document lock because this handler runs from the modeless palette.
        Using EDs.DOC().LockDocument
            Call mdl_setup_sxcad.Khoi_Tao_sxcad()
        End Using

        CurrentSteel.Convert()
        Dim basePoint = Point3d.Origin
        Dim thep = CurrentSteel.DrawCurve()
        If thep Is Nothing Then Exit Sub
        ' Moves the curve so its lower-left bound sits on the origin, so the placement offset
        ' applies from that corner.
        thep.TransformBy(Matrix3d.Displacement(-thep.Bounds.Value.MinPoint.GetAsVector()))

        ' basePoint starts at the origin, so this test passes and the jig always runs; any result
        ' other than OK exits without adding anything.
        If Coords.Dist2d(basePoint, Point3d.Origin) < 1 Then
            Dim ent As New DBObjectCollection
            ent.Add(thep)
            Dim msg As String = ""
            If JigTranslationWithoutBasePoint(ent, basePoint, "", msg, "Chon diem dat: ") <> PromptStatus.OK Then Exit Sub
        End If

        thep.TransformBy(Matrix3d.Displacement(basePoint.GetAsVector))

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Using doc.LockDocument
            ' The xdata tag differs per draw variant (MB with 1 here, MD and MC with "" below).
            Xdatas.AddXdata(thep, "MIVELIA.MBD.TCT.MB", 1)
            Dim id = Ents.ToDatabase(thep, Nothing, Nothing)

            ' The record is attached only when the entity was actually added to the database.
            If Not id.IsNull Then
                TaoThepVoids.SaveSteel_Click(CurrentSteel, id)
            End If

        End Using

    End Sub
    ''' <summary>
    ''' Same placement flow as bDrawThep, using DrawMBMC(True) and MD xdata.
    ''' </summary>
    Private Sub bDrawThep1_Click(sender As Object, e As RoutedEventArgs)
        WriteSteel(CurrentSteel)

        If Not SteelInfor.SupportSteelDrawing.contains(CurrentSteel.Block) Then
            MsgBox("Không hỗ trợ loại thép hiện hành " & CurrentSteel.Block, MsgBoxStyle.Information, "sxCAD | Thống kê thép | www.altarix.com")
        End If

        Using EDs.DOC().LockDocument
            Call mdl_setup_sxcad.Khoi_Tao_sxcad()
        End Using

        CurrentSteel.Convert()
        Dim basePoint = Point3d.Origin
        Dim thep = CurrentSteel.DrawMBMC(True)
        If thep Is Nothing Then Exit Sub
        thep.TransformBy(Matrix3d.Displacement(-thep.Bounds.Value.MinPoint.GetAsVector()))

        If Coords.Dist2d(basePoint, Point3d.Origin) < 1 Then
            Dim ent As New DBObjectCollection
            ent.Add(thep)
            Dim msg As String = ""
            If JigTranslationWithoutBasePoint(ent, basePoint, "", msg, "Chon diem dat: ") <> PromptStatus.OK Then Exit Sub
        End If

        thep.TransformBy(Matrix3d.Displacement(basePoint.GetAsVector))

        Using EDs.DOC().LockDocument
            Xdatas.AddXdata(thep, "MIVELIA.MBD.TCT.MD", "")
            Dim id = Ents.ToDatabase(thep, Nothing, Nothing)

            If Not id.IsNull Then
                TaoThepVoids.SaveSteel_Click(CurrentSteel, id)
            End If

        End Using

    End Sub
    ''' <summary>
    ''' Same flow again with DrawMBMC(False) and MC xdata.
    ''' </summary>
    Private Sub bDrawThep2_Click(sender As Object, e As RoutedEventArgs)
        WriteSteel(CurrentSteel)

        If Not SteelInfor.SupportSteelDrawing.contains(CurrentSteel.Block) Then
            MsgBox("Không hỗ trợ loại thép hiện hành " & CurrentSteel.Block, MsgBoxStyle.Information, "sxCAD | Thống kê thép | www.altarix.com")
        End If

        Using EDs.DOC().LockDocument
            Call mdl_setup_sxcad.Khoi_Tao_sxcad()
        End Using

        CurrentSteel.Convert()
        Dim basePoint = Point3d.Origin
        Dim thep = CurrentSteel.DrawMBMC(False)
        If thep Is Nothing Then Exit Sub
        thep.TransformBy(Matrix3d.Displacement(-thep.Bounds.Value.MinPoint.GetAsVector()))

        If Coords.Dist2d(basePoint, Point3d.Origin) < 1 Then
            Dim ent As New DBObjectCollection
            ent.Add(thep)
            Dim msg As String = ""
            If JigTranslationWithoutBasePoint(ent, basePoint, "", msg, "Chon diem dat: ") <> PromptStatus.OK Then Exit Sub
        End If

        thep.TransformBy(Matrix3d.Displacement(basePoint.GetAsVector))

        Using EDs.DOC().LockDocument
            Xdatas.AddXdata(thep, "MIVELIA.MBD.TCT.MC", "")
            Dim id = Ents.ToDatabase(thep, Nothing, Nothing)

            If Not id.IsNull Then
                TaoThepVoids.SaveSteel_Click(CurrentSteel, id)
            End If

        End Using
    End Sub

    Private Sub bGanThepToText_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.GAN_SXCAD ", False, False, False)
    End Sub

    Private Sub bGhiChuThep2_Click(sender As Object, e As RoutedEventArgs) Handles bGhiChuThep2.Click
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.GCH_SXCAD ", False, False, False)
    End Sub
    Private Sub bDimThep_Click(sender As Object, e As RoutedEventArgs) Handles bDimThep.Click
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.DTS_VALLAVAN ", False, False, False)
    End Sub
    Private Sub BCopyThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.CCT_VALLAVAN ", False, False, False)
    End Sub

    Private Sub bGhiChuThep3_Click(sender As Object, e As RoutedEventArgs) Handles bGhiChuThep3.Click
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.KHT3_SXCAD ", False, False, False)
    End Sub

    ''' <summary>
    ''' Labels a selected bar: bid goes in as Null and is then opened, so the label depends on
    ''' LayThongTinThep supplying both the entity and at least three points.
    ''' </summary>
    <CommandMethod("KHT3_SXCAD")>
    Public Sub Ky_hieu_Thep_3()
        Using EDs.DOC().LockDocument
            Dim bid As ObjectId = ObjectId.Null
            Dim points = CotMatCatWPF.LayThongTinThep(bid)
            If points Is Nothing OrElse points.Count < 3 Then Exit Sub
            Dim basePointX = Point3d.Origin.X
            Dim basePointY = Point3d.Origin.Y
            Dim p1 = points(0)
            Dim p2 = points(1)
            Dim p3 = points(2)


            Using tr As Transaction = Curs.Start(Nothing)
                ' Opens for write, skips erased objects, and opens even on a locked layer.
                Dim ent As Entity = tr.GetObject(bid, OpenMode.ForWrite, False, True)
                ' Only entities carrying "MIVELIA.VHH.TTH" xdata are labelled.
                If ent.IsNN AndAlso ent.GetXDataForApplication("MIVELIA.VHH.TTH").IsNN Then
                    Dim thep = SteelInfor.ReadFrom(ent)
                    ' %%c is the AutoCAD diameter code, so SL1 "6" and DK "12" give the text
                    ' 6%%c12, placed through the first three points.
                    cls_ChenThep.KyhieuThep_Xdata(p1.X, p1.Y, p2.X, p2.Y, p3.X, p3.Y, thep.SL1 & "%%c" & thep.DK, thep.SH, SteelItemExts.cao_chu_form_tao_thep(), basePointX, basePointY, bid)
                End If
                tr.Commit()
            End Using


        End Using
    End Sub

    ''' <summary>
    ''' Distance picker: the second prompt rubber-bands from the first point, and cancelling either
    ''' prompt changes nothing.
    ''' </summary>
    <CommandMethod("LKTT_SXCAD")>
    Public Sub Lay_Kich_Thuoc()
        Dim editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor
        Dim options1 As PromptPointOptions = New PromptPointOptions(vbLf & "Chọn điểm thứ nhất:")
        Dim result1 As PromptPointResult = editor.GetPoint(options1)

        If result1.Status <> PromptStatus.OK Then
            Return
        End If
        Dim point1 As Point3d = result1.Value

        Dim options2 As PromptPointOptions = New PromptPointOptions(vbLf & "Chọn điểm thứ hai:")
        options2.UseBasePoint = True
        options2.BasePoint = point1
        Dim result2 As PromptPointResult = editor.GetPoint(options2)

        If result2.Status <> PromptStatus.OK Then
            Return
        End If

        Dim point2 As Point3d = result2.Value

        Dim distance As Double = point1.DistanceTo(point2)

        ' Writes to the palette instance held by MyCommands, not to Me; e.g. 3000.4 becomes
        ' "3000/150", and since SL1 is not in VisibleTextbox, Calculate does not run.
        MyCommands._TaoThepWPF.SL1.Text = (distance.ToString("0")) & "/150"
    End Sub

    Private Sub bLayKichThuoc_Click(sender As Object, e As RoutedEventArgs) Handles bLayKichThuoc.Click
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.LKTT_SXCAD ", False, False, False)
    End Sub

    Private Sub BNhanThep_OnClick(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.BeThep_vallaVan ", False, False, False)
    End Sub

    Private Sub btn_Chuyen_PLINE_Thep_Click(sender As Object, e As RoutedEventArgs)

        ' Unlike the other buttons, this echoes the command and sends its name without the "_."
        ' prefix.
        EDs.DOC().SendStringToExecute("ChuyenPline_Thep_VALLAVAN ", False, True, False)
    End Sub
    Private Sub btn_SaoChepThuocTinhThep_Click(sender As Object, e As RoutedEventArgs)
        Dim docs As DocumentCollection = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager
        Dim doc As Document = docs.MdiActiveDocument
        If doc Is Nothing Then Exit Sub
        doc.SendStringToExecute("_.MPS_sxCAD ", False, False, False)
    End Sub

End Class
End Namespace

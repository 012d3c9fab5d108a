' Turns a list of SteelInfor rows into bar-cutting reports and inserts them into the drawing as up
' to three tables. CatThep converts each row to a BarDetail in metres and builds the input for the
' CutResultWPF window. It does this through ReportDatas, which returns the cutting rows, the
' comparison rows and one drawing collection per cutting row. ReportDatas stops at a license check
' before showing the window, and it fills its lists only when the window asks for drawing and
' holds a best cut. CatThepOld computes the same three reports with CutbarAnalyze instead of the
' window. Each table is inserted only after the previous one returns PromptStatus.OK.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports CutSteelResultReporter
Imports vallavan.ExternalPrograms
Imports vallavan.Mat_Bang_Dam
Imports vallavan.sxBasic

Namespace CatThep
Module SteelvsBarExts
    <Extension()>
    Public Sub CatThep(steels As List(Of SteelInfor))
        ReadParams()
        Dim bars = New List(Of BarDetail)

        For Each steel In steels
            ' Lengths are scaled by 0.001, so 6000 becomes 6; CByte and CLng throw if the diameter
            ' or count does not convert or does not fit.
            bars.Add(New BarDetail With {.Mark = steel.SH, .CK = steel.CauKien, .Diameter = CByte(steel.DK), .Quantity = CLng(steel.ToanBo), .Length = CDbl(steel.ChieuDai) * 0.001})
        Next
        Dim report01 = New List(Of String)
        Dim report02 = New List(Of String)
        Dim report03 = New List(Of String)
        Dim objs = New List(Of DBObjectCollection)

        Dim useWPF = True
        If useWPF Then
            Dim datas = New List(Of String)
            Dim scount = 1
            ' Diameters are handled largest first, and any group under 10 is left out of every
            ' report. scount numbers the groups, not the bars, so every bar of the largest
            ' diameter carries 1, the next diameter 2, and so on.
            For Each g In bars.GroupBy(Function(x) x.Diameter).OrderBy(Function(x) -x.Key)
                If g.Key < 10 Then Continue For
                Dim databars = g.ToList
                For Each da In databars

                    report01.Add(da.Diameter & vbTab & da.Mark & vbTab & da.Quantity & vbTab & da.Length.ToString("0.###"))
                    ' Each input line for the window is group number, mark, diameter, length
                    ' turned back into millimetres, and quantity, tab separated; the lines are
                    ' joined with vbLf below.
                    datas.Add(String.Join(vbTab, scount.ToString, da.Mark, da.Diameter, da.Length * 1000, da.Quantity))
                Next

                scount += 1
            Next

            If datas.Count > 0 Then
                ' report02 and report03 are filled through ByRef, and report03 is replaced by a
                ' new list inside ReportDatas. An empty result means the license check failed or
                ' the window produced no rows to draw, and then no table is inserted. If every
                ' diameter was under 10, this call is skipped and the tables are built from empty
                ' lists.
                objs = ReportDatas(String.Join(vbLf, datas), report02, report03)

                If objs.Count = 0 Then Return
            End If
        Else
            Dim cutindex = 1
            For Each g In bars.GroupBy(Function(x) x.Diameter).OrderBy(Function(x) x.Key)
                If g.Key < 10 Then Continue For
                Dim databars = g.ToList
                Dim databars2 = ReCalculatebar(databars)
                For Each da In databars2
                    report01.Add(da.Diameter & vbTab & da.Mark & vbTab & da.Quantity & vbTab & da.Length.ToString("0.###"))
                Next
                Dim tong = Aggregate ba In databars2 Into Sum(ba.Length * ba.Quantity)
                Dim ket = CutbarAnalyze(databars2)
                Dim tong1 = Aggregate ba In ket Into Sum(maxLength1() * ba.TotalNum)
                Dim du = tong1 - tong
                report03.Add(g.Key & vbTab & tong & vbTab & tong1 & vbTab & (1 - tong1 / tong).ToString("0.00%"))

                For Each da In ket
                    Dim indx = ket.IndexOf(da)
                    report02.Add(g.Key & vbTab & (indx + cutindex) & vbTab & da.Mark & vbTab & da.TotalNum & vbTab & da.Length.ToString("0.###") & vbTab & (maxLength1() - da.Length).ToString("0.###"))
                    objs.Add(If((maxLength1() - da.Length) > 0.001, SampleBars.DrawBar(databars2, "MIVELIA.MBD", da.Mark), New DBObjectCollection))
                Next
                cutindex += ket.Count
                Continue For
            Next

        End If




        Dim datarep = ""

        Dim tieude6 = String.Join(vbLf, report01)
        ' Summary table: one row per bar from report01, matching the four header columns. The
        ' later tables are nested so that a non-OK prompt stops the rest.
        Dim kq1 = CreateCutSteelTables.InsertCutsteelTableGetPoint(tieude6, True, "ĐK (mm)" & vbTab & "Số hiệu" & vbTab & "Số thanh" & vbTab & "Dài (m)", "BẢNG TỔNG HỢP THÉP", datarep, "MIVELIA.MBD", Nothing, Nothing)

        If kq1 = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            datarep = ""
            Dim tieude = String.Join(vbLf, report02)
            ' objs goes in with the cutting rows and holds one collection per row of report02, in
            ' the same order.
            Dim kq2 = CreateCutSteelTables.InsertCutsteelTableGetPoint(tieude, False, "ĐK (mm)" & vbTab & "Lần cắt" & vbTab & "Phương án tối ưu hóa cắt thép" & vbTab & "Số cây " & maxLength1() & "m" & vbTab & "Tổng chiều dài (m)" & vbTab & "Dư thừa (m)" & vbTab & "Diễn họa cắt thép", "BẢNG TỔNG HỢP CẮT THÉP", datarep, "MIVELIA.MBD", objs, Nothing)
            If kq2 = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Dim tieude2 = String.Join(vbLf, report03)
                Dim kq3 = CreateCutSteelTables.InsertCutsteelTableGetPoint(tieude2, False, "ĐK (mm)" & vbTab & "Lý thuyết" & vbTab & "Thực tế" & vbTab & "Sai lệch", "BẢNG SO SÁNH LƯỢNG THÉP", datarep, "MIVELIA.MBD", Nothing, Nothing)
                If kq3 = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns an empty list without opening the cutting window when Kiem_Tra_Ban_Quyen99 fails;
    ''' main1 is then shown modally instead.
    ''' </summary>
    <Extension()>
    Public Function ReportDatas(datas As String, ByRef BangTongHopCatThep As List(Of String), ByRef BangSoSanhLuongThep As List(Of String)) As List(Of DBObjectCollection)
        Dim DBs = New List(Of DBObjectCollection)
        Dim main1 = New Active_main
        If Not main1.Kiem_Tra_Ban_Quyen99() Then
            EDs.WriteLine("1368", "")
            Application.ShowModalDialog(main1)
            Return DBs
        End If

        Dim frmCut = New CutResultWPF()
        frmCut.InAutOCAD = True
        ' Input goes through a shared field and must be set before ShowDialog; the stock length
        ' (m, as CTT1_SXCAD saves it) and the lap (in diameters) go where the window restores its
        ' boxes from.
        CutResultWPF.datas = datas
        jalviRen.Regs.Set("MIVELIA\SCD", "plankLength", (maxLength1() * 1000).ToString())
        jalviRen.Regs.Set("MIVELIA\SCD", "NoiThepD", lapLength1().ToString())
        ' ShowDialog blocks until the window closes; results are read afterwards from
        ' ShouldBeDrawn and the shared BestCut field.
        frmCut.ShowDialog()

        If frmCut.ShouldBeDrawn AndAlso IsNN(CutResultWPF.BestCut) Then

            ' Each plank of the best cut becomes one BarDetail row through toBar. The rows are
            ' grouped by diameter, largest first, skipping diameters under 10 as in CatThep.
            Dim cuts As List(Of BarDetail) = (From item In CutResultWPF.BestCut.Planks Select BarDetailsvsPlankExts.toBar(item)).ToList
            For Each g In cuts.GroupBy(Function(x) x.Diameter).OrderBy(Function(x) -x.Key)
                If g.Key < 10 Then Continue For
                Dim total As Double = Aggregate da In g Into Sum(da.Length * da.Quantity)
                Dim datas1 = g.ToList
                Dim tong1 = Aggregate ba In datas1 Into Sum(maxLength1() * ba.TotalNum)

                For Each da In datas1
                    Dim indx = datas1.IndexOf(da)
                    ' Columns follow the cutting-table header: diameter, CK, cutinfor, TotalNum,
                    ' then Length minus MinLength and MinLength, both to three decimals.
                    Dim text0 = g.Key & vbTab & da.CK & vbTab & da.cutinfor & vbTab & da.TotalNum & vbTab & (da.Length - da.MinLength).ToString("0.###") & vbTab & da.MinLength.ToString("0.###")
                    BangTongHopCatThep.Add(text0)


                    ' One drawing collection is added per row, so DBs stays index-aligned with
                    ' BangTongHopCatThep.
                    Dim dbsBar = SampleBars.DrawBar(da, "MIVELIA.MBD")
                    DBs.Add(dbsBar)
                Next
            Next

            ' Assigning a new list reaches the caller only because the parameter is ByRef. These
            ' groups come straight from BestCut.Planks, unsorted and with no diameter filter.
            BangSoSanhLuongThep = New List(Of String)
            Dim indx1 = 0
            For Each g In CutResultWPF.BestCut.Planks.GroupBy(Function(x) x.diameter)
                ' totaWeight1 is TotalCount times plankLength summed over the group's planks;
                ' GetWeight is applied with the group's first plank.
                Dim totaWeight1 = Aggregate da In g Into Sum(da.TotalCount * da.plankLength)
                ' Only Normal (cut) pieces count as waste here, each weighted by its plank count.
                Dim totalCutWeight = Aggregate da In g Into Sum(Aggregate c In da.Cuts Where c.PlankType = PlankType.Normal Into Sum(da.count * c.wasted))
                Dim totaWasteWeight = Aggregate da In g Into Sum(Aggregate c In da.Cuts Where c.PlankType = PlankType.W Into Sum(da.count * c.plankLength))
                ' The last column is waste over stock: with totaWeight1 120 and totalCutWeight 6
                ' it reads 5.00%, and the third column weighs 126.
                Dim text1 = g.Key & vbTab & CutPlankExts.GetWeight(g.FirstOrDefault, totaWeight1) & vbTab & CutPlankExts.GetWeight(g.FirstOrDefault, totaWeight1 + totalCutWeight) & vbTab & (totalCutWeight / totaWeight1).ToString("0.00%")
                BangSoSanhLuongThep.Add(text1)
                indx1 += 1
            Next
        End If

        Return DBs
    End Function

    ''' <summary>
    ''' Same input conversion and tables as CatThep, but the cutting plan comes from ReCalculatebar
    ''' and CutbarAnalyze per diameter, smallest diameter first, with no window or license check.
    ''' </summary>
    <Extension()>
    Public Sub CatThepOld(steels As List(Of SteelInfor))
        ReadParams()
        Dim bars = New List(Of BarDetail)

        For Each steel In steels
            bars.Add(New BarDetail With {.Mark = steel.SH, .CK = steel.CauKien, .Diameter = CByte(steel.DK), .Quantity = CLng(steel.ToanBo), .Length = CDbl(steel.ChieuDai) * 0.001})
        Next
        Dim report01 = New List(Of String)
        Dim report02 = New List(Of String)
        Dim report03 = New List(Of String)
        Dim objs = New List(Of DBObjectCollection)
        Dim cuttingStep As Integer = 1
        For Each g In bars.GroupBy(Function(x) x.Diameter).OrderBy(Function(x) x.Key)
            If g.Key < 10 Then Continue For
            Dim databars = g.ToList
            Dim databars2 = ReCalculatebar(databars)
            For Each da In databars2
                report01.Add(da.Diameter & vbTab & da.Mark & vbTab & da.Quantity & vbTab & da.Length.ToString("0.###"))
            Next
            ' tong is the required length, and tong1 is the stock used, maxLength1 per bar times
            ' TotalNum. The percentage 1 - tong1/tong is negative when stock exceeds need; for
            ' example, tong 100 and tong1 108 give -8.00%.
            Dim tong = Aggregate Ba In databars2 Into Sum(Ba.Length * Ba.Quantity)
            Dim ket = CutbarAnalyze(databars2)
            Dim tong1 = Aggregate ba In ket Into Sum(maxLength1() * ba.TotalNum)
            Dim du = tong1 - tong
            report03.Add(g.Key & vbTab & tong & vbTab & tong1 & vbTab & (1 - tong1 / tong).ToString("0.00%"))

            For Each da In ket
                Dim indx = ket.IndexOf(da)
                ' Cutting steps are numbered across diameters: if the first diameter yields 3
                ' patterns they are 1 to 3, and the next diameter starts at 4 after cuttingStep +=
                ' ket.Count. The last column is the leftover of one stock bar.
                report02.Add(g.Key & vbTab & (indx + cuttingStep) & vbTab & da.Mark & vbTab & da.TotalNum & vbTab & da.Length.ToString("0.###") & vbTab & (maxLength1() - da.Length).ToString("0.###"))
                ' Patterns with 1 mm of leftover or less get an empty collection instead of a
                ' drawing, which keeps objs at one entry per report02 row.
                objs.Add(If((maxLength1() - da.Length) > 0.001, SampleBars.DrawBar(databars2, "MIVELIA.MBD", da.Mark), New DBObjectCollection))
            Next
            cuttingStep += ket.Count
            Continue For
        Next

        Dim datarep = ""

        Dim tieude6 = String.Join(vbLf, report01)
        ' Tables are inserted as in CatThep, each only after the previous insert returns OK.
        Dim kq1 = CreateCutSteelTables.InsertCutsteelTableGetPoint(tieude6, True, "ĐK (mm)" & vbTab & "Số hiệu" & vbTab & "Số thanh" & vbTab & "Dài (m)", "BẢNG TỔNG HỢP THÉP", datarep, "MIVELIA.MBD", Nothing, Nothing)

        If kq1 = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
            datarep = ""
            Dim tieude = String.Join(vbLf, report02)
            Dim kq2 = CreateCutSteelTables.InsertCutsteelTableGetPoint(tieude, False, "ĐK (mm)" & vbTab & "Lần cắt" & vbTab & "Phương án tối ưu hóa cắt thép" & vbTab & "Số cây " & maxLength1() & "m" & vbTab & "Tổng chiều dài (m)" & vbTab & "Dư thừa (m)" & vbTab & "Diễn họa cắt thép", "BẢNG TỔNG HỢP CẮT THÉP", datarep, "MIVELIA.MBD", objs, Nothing)
            If kq2 = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then
                Dim tieude2 = String.Join(vbLf, report03)
                Dim kq3 = CreateCutSteelTables.InsertCutsteelTableGetPoint(tieude2, False, "ĐK (mm)" & vbTab & "Lý thuyết" & vbTab & "Thực tế" & vbTab & "Sai lệch", "BẢNG SO SÁNH LƯỢNG THÉP", datarep, "MIVELIA.MBD", Nothing, Nothing)
                If kq3 = Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then

                End If
            End If
        End If
    End Sub

End Module
End Namespace

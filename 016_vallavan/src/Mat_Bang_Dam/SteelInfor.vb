' Holds one rebar bending record for AutoCAD drawings: a shape block name, a diameter, segment
' lengths, counts, a cut length, a total length and a weight, all kept as strings. A record comes
' from one of three sources: a dynamic block, where the shape and lengths are derived from its
' properties and its DKT attribute; plain block attributes; or xdata stored under XName and read
' by ReadFrom. SaveTo writes the fields back in the fixed order that ReadFrom reads. For curves
' whose block is listed in SupportSteelDrawing, ReadFrom re-measures the lengths from the geometry
' and saves the record back at once. Hieu_Chinh_Chieu_Daitk lengthens bars over 11700, and Convert
' and Hieu_Chinh_Chieu_Dai derive DT and TL from DAI, SLA and DK.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sxcad.mdl_setup_sxcad
Namespace Mat_Bang_Dam
Public Class SteelInfor
    ''' <summary>
    ''' Besides XName, ReadFrom checks the three xdata application names below to decide how a TH.14
    ''' or TH.16 curve is measured.
    ''' </summary>
    Public Const XCT As String = "MIVELIA.MBD.TCT"
    Public Const XMC As String = "MIVELIA.MBD.TCT.MC"
    Public Const XMB As String = "MIVELIA.MBD.TCT.MB"
    Public Const XMD As String = "MIVELIA.MBD.TCT.MD"
    ''' <summary>
    ''' Shape blocks whose curves ReadFrom re-measures and writes back, and whose names it compares
    ''' with Block.
    ''' </summary>
    Public Shared Property SupportSteelDrawing = New List(Of String) From {"TH.2", "TH.3", "TH.6", "TH.9", "TH.14", "TH.16"}

    ''' <summary>
    ''' Application name for the record's xdata; index 0 of the read buffer is this name, so the
    ''' fields start at index 1.
    ''' </summary>
    Public Const XName As String = "MIVELIA.VHH.TTH"
    Public BRS As List(Of BlockReference) = New List(Of BlockReference)
    Public LNS As List(Of Line) = New List(Of Line)
    ''' <summary>
    ''' Set by the constructors that take a block reference; ReadFrom sets Curve instead.
    ''' </summary>
    Public BlockReference As BlockReference
    Public Curve As Curve
    Public Property RealName As String

    ''' <summary>
    ''' Only the THEP-LOAI 4 branch fills these, from the leg1 and leg2 properties.
    ''' </summary>
    Public LEG1 As Object = Nothing
    Public LEG2 As Object = Nothing
    ''' <summary>
    ''' Tags compare without case, and the transaction constructor keeps only the first attribute
    ''' met for each tag.
    ''' </summary>
    Public Attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public AttributeIDs As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(br As BlockReference, TenCK As String, SoluongCK As String, _RealName As String)
        BlockReference = br
        BRS.Add(br)
        RealName = _RealName

        ' L1 and L3 are rounded up to whole units before they are summed; L4 and L5 are kept exact
        ' for the comparisons below.
        Dim len1 = Math.Ceiling((br.DoubleProperty("L1", 0)))
        Dim len3 = Math.Ceiling(br.DoubleProperty("L3", 0))
        Dim len4 = (br.DoubleProperty("L4", 0))
        Dim len5 = (br.DoubleProperty("L5", 0))

        Dim D1 = br.DoubleProperty("D1", 0)
        Dim D2 = br.DoubleProperty("D2", 0)

        Dim C1 = br.DoubleProperty("C1", 0)
        Dim C2 = br.DoubleProperty("C2", 0)

        ' DKT is read from its "%%C" marker up to "-L=" if present, the markers are removed, and
        ' the rest is split on a, A or @. The first number is taken as the diameter and the last
        ' as the spacing, so "2%%C16a200-L=..." gives 16 and 200.
        Dim mVal = br.Attribute("M", Nothing).ToDouble(0)
        Dim DKT = br.Attribute("DKT", Nothing)
        Dim vt = DKT.IndexOf("%%C", StringComparison.OrdinalIgnoreCase)
        If vt < 0 Then vt = 0
        Dim mc = DKT.Substring(vt)
        Dim vt1 = mc.IndexOf("-L=", StringComparison.OrdinalIgnoreCase)
        If vt1 > 0 Then
            mc = mc.Substring(0, vt1)
        End If
        Dim splitToDouble = mc.[Rem]({"%%C", "%%c", "d"}).SplitToDouble("a", "A", "@")
        Dim duongKinhVal = splitToDouble.FirstOrDefault
        Dim daf = splitToDouble.LastOrDefault
        ' A missing spacing becomes -1, so the SL1 division below never divides by zero.
        If daf = 0 Then daf = -1
        ' AndAlso binds tighter than OrElse, so THEP-LOAI 1 always gives TH.2, while THEP-LOAI 2
        ' gives TH.2 only when both L4 and L5 are within 0.1 of zero.
        If RealName.Any({"THEP-LOAI 1"}) OrElse RealName.Any({"THEP-LOAI 2"}) AndAlso len4.Eq(0, 0.1) AndAlso len5.Eq(0, 0.1) Then
            Block = "TH.2"
            L2 = Round(len1 + len3, 1).ToString
            M = If(mVal > 0, mVal, 10 * duongKinhVal).ToString("0")
        ElseIf RealName.Any({"THEP-LOAI 2"}) AndAlso ((len4 <= 25) OrElse (len5 <= 25)) Then
            Block = "TH.6"
            If len4 > len5 Then
                L1 = Round(len4, 5).ToString
            Else
                L1 = Round(len5, 5).ToString
            End If

            L2 = Round(len1 + len3, 1).ToString
            M = If(mVal > 0, mVal, 10 * duongKinhVal).ToString("0")
        ElseIf RealName.Any({"THEP-LOAI 2"}) Then
            Block = "TH.9"
            L1 = Round(len4, 5).ToString
            L2 = Round(len1 + len3, 1).ToString
            L3 = Round(len5, 5).ToString
        ElseIf RealName.Any({"THEP-LOAI 3"}) Then
            Block = "TH.3"
            L2 = Round(len1 + len3, 1).ToString
            M = If(mVal > 0, mVal, 10 * duongKinhVal).ToString("0")
        ElseIf RealName.Any({"THEP-LOAI 4"}) Then
            ' If RealName matches none of the four types, Block is still Nothing when Key is built
            ' from it below.
            Block = "TH.70"
            L1 = Round(len1 + len3, 1).ToString
            L2 = Round(len4, 1).ToString
            L3 = Round(len5, 1).ToString
            L4 = Round(C1, 1).ToString
            L5 = Round(C2, 1).ToString
            LEG1 = br.Property("leg1", Nothing)
            LEG2 = br.Property("leg2", Nothing)
        End If

        ' Needs L1..L5 and M from the branch above, and the diameter.
        DK = duongKinhVal.ToString
        GetDAI()

        CauKien = TenCK
        Key = Block.Replace(".", "_")
        Name = Block
        SH = If(br.Attribute("SH", Nothing) <> "", br.Attribute("SH", Nothing), br.Attribute("KHT", Nothing))
        ' The bar count is the spread divided by the spacing, rounded up, plus one: D1 1000, D2
        ' 500 and spacing 200 give 8 + 1 = 9. SLA multiplies this by the member count, so a count
        ' of 4 gives 36.
        SL1 = CStr(CDbl(Math.Ceiling((D1 + D2) / daf).ToString) + 1)
        SLA = (SL1.ToDouble(0) * SoluongCK.ToDouble(0)).ToString
        Buoc = daf
        A = daf
    End Sub

    ''' <summary>
    ''' Bars up to 11700 or under 10 in diameter are returned unchanged. Otherwise hc =
    ''' Neo_thep_MD() * tD is added once for each extra piece. If hc were 400, tL 20000 would give
    ''' m1 = Int(19599 / 11300) = 1 and a result of 20400.
    ''' </summary>
    Public Shared Function Hieu_Chinh_Chieu_Daitk(tL As Decimal, tD As Decimal) As Double
        If tL <= 11700 Or tD < 10 Then Return tL
        Dim hc = mdl_setup_sxcad.Neo_thep_MD() * tD
        Dim m1 = Int((tL - hc - 1) / (11700 - hc))
        Dim rs = hc * m1
        Return tL + rs

    End Function

    ''' <summary>
    ''' Computes the cut length DAI for each type from the segments built in the constructor, passes
    ''' it through Hieu_Chinh_Chieu_Daitk, and sets DT to the same single-bar value. Convert later
    ''' replaces DT with a total.
    ''' </summary>
    Public Sub GetDAI()

        If RealName.Any({"THEP-LOAI 1"}) Then
            DAI = L2
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, DK.ToDouble(0)).ToString
            DT = DAI
        ElseIf RealName.Any({"THEP-LOAI 2"}) Then
            DAI = Round(L1.ToDouble(0) + L2.ToDouble(0) + L3.ToDouble(0), 1).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, DK.ToDouble(0)).ToString
            DT = DAI
        ElseIf RealName.Any({"THEP-LOAI 3"}) Then
            DAI = Round(L2.ToDouble(0) + 2 * M.ToDouble(0), 1).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, DK.ToDouble(0)).ToString
            DT = DAI
        ElseIf RealName.Any({"THEP-LOAI 4"}) Then
            DAI = Round(L1.ToDouble(0) + L2.ToDouble(0) + L3.ToDouble(0) + L4.ToDouble(0) + L5.ToDouble(0), 1).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, DK.ToDouble(0)).ToString
            DT = DAI
        End If
    End Sub

    ''' <summary>
    ''' Replaces the main segment with l1l3, rounded up to a multiple of 5 (L2 for types 1 to 3, L1
    ''' for type 4), and then recomputes DAI and DT as GetDAI does. The RealName parameter hides the
    ''' property.
    ''' </summary>
    Public Sub UpdateThepLoai(ByVal RealName As String, ByVal l1l3 As Double)

        If RealName.Any({"THEP-LOAI 1"}) Then
            L2 = Round(l1l3, 5).ToString
            DAI = L2
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, DK.ToDouble(0)).ToString
            DT = DAI
        ElseIf RealName.Any({"THEP-LOAI 2"}) Then
            L2 = Round(l1l3, 5).ToString
            DAI = (L2.ToDouble(0) + Round(L1.ToDouble(0) + L3.ToDouble(0), 1)).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, DK.ToDouble(0)).ToString
            DT = DAI
        ElseIf RealName.Any({"THEP-LOAI 3"}) Then
            L2 = Round(l1l3, 5).ToString
            DAI = (L2.ToDouble(0) + Round(2 * M.ToDouble(0), 1)).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, DK.ToDouble(0)).ToString
            DT = DAI
        ElseIf RealName.Any({"THEP-LOAI 4"}) Then
            L1 = Round(l1l3, 5).ToString
            DAI = (L1.ToDouble(0) + Round(L2.ToDouble(0) + L3.ToDouble(0) + L4.ToDouble(0) + L5.ToDouble(0), 1)).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, DK.ToDouble(0)).ToString
            DT = DAI
        End If
    End Sub

    ''' <summary>
    ''' Rounds to 3 decimals first, so float noise such as 1235.0000001 stays at 1235 and does not
    ''' round up to 1240. Then it rounds up to a multiple of d: Round(1231.2, 5) = 5 *
    ''' Ceiling(246.24) = 1235.
    ''' </summary>
    Public Shared Function Round(dai As Double, Optional d As Double = 5) As Double
        Return d * Math.Ceiling((Math.Round(dai, 3)) / d)
    End Function

    ''' <summary>
    ''' Copies the stored attribute values as they are, with no computation. When SH is empty or
    ''' Nothing, which VB treats as equal to "", SH falls back to STT.
    ''' </summary>
    Public Sub New(br As BlockReference, TenCK As String)
        CauKien = TenCK
        Key = br.RealName.Replace(".", "_")
        Name = br.RealName
        Block = br.RealName
        SH = If(br.Attribute("SH", Nothing) <> "", br.Attribute("SH", Nothing), br.Attribute("STT", Nothing))
        DK = br.Attribute("DK", Nothing)
        SL1 = br.Attribute("SL1", Nothing)
        SLA = br.Attribute("SLA", Nothing)
        DAI = br.Attribute("DAI", Nothing)
        DT = br.Attribute("DT", Nothing)
        L1 = br.Attribute("L1", Nothing)
        L2 = br.Attribute("L2", Nothing)
        L3 = br.Attribute("L3", Nothing)
        L4 = br.Attribute("L4", Nothing)
        L5 = br.Attribute("L5", Nothing)
        L6 = br.Attribute("L6", Nothing)
        Buoc = br.Attribute("Buoc", Nothing)
        A = br.Attribute("A", Nothing)
        D = br.Attribute("D", Nothing)
        H = br.Attribute("H", Nothing)
        R = br.Attribute("R", Nothing)
        M = br.Attribute("M", Nothing)
        SV = br.Attribute("SV", Nothing)
    End Sub
    ''' <summary>
    ''' ReadFrom and Clone start from this empty record.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' A BlockReference is not a Curve, so the ReadFrom call here never re-measures or writes back,
    ''' and only its CauKien is kept. The rest of the record comes from the attributes read in tr.
    ''' </summary>
    Public Sub New(br As BlockReference, tr As Transaction)
        BlockReference = br
        Dim s As SteelInfor = ReadFrom(br)
        CauKien = s.CauKien
        For Each i In br.AttributeCollection
            Dim id As ObjectId = i
            Dim bc As AttributeReference = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeReference)
            If bc Is Nothing Then Continue For
            If Attributes.ContainsKey(bc.Tag) = False Then
                If AttributeIDs.ContainsKey(bc.Tag) = False Then
                    Attributes.Add(bc.Tag, bc.TextString)
                    AttributeIDs.Add(bc.Tag, id)
                End If
            End If
        Next
        ' STT and SH both come from the SH tag, and every missing tag gives an empty string.
        STT = If(Attributes.ContainsKey("SH"), Attributes("SH"), "")
        DuongKinh = If(Attributes.ContainsKey("DK"), Attributes("DK"), "")
        ChieuDai = If(Attributes.ContainsKey("DAI"), Attributes("DAI"), "")
        OneCK = If(Attributes.ContainsKey("SL1"), Attributes("SL1"), "")
        ToanBo = If(Attributes.ContainsKey("SLA"), Attributes("SLA"), "")
        TongChieuDai = If(Attributes.ContainsKey("DT"), Attributes("DT"), "")
        TrongLuong = If(Attributes.ContainsKey("TL"), Attributes("TL"), "")
        SH = If(Attributes.ContainsKey("SH"), Attributes("SH"), "")

    End Sub
    ''' <summary>
    ''' Every value is a string, and numbers are parsed from it (with 0 as the default) wherever
    ''' they are needed.
    ''' </summary>
    Public Property STT As String
    Public Property DuongKinh As String
    Public Property ChieuDai As String
    Public Property OneCK As String
    Public Property ToanBo As String
    Public Property TongChieuDai As String
    Public Property TrongLuong As String
    Public Property DT As String
    Public Property TL As String
    Public Property CauKien As String
    Public Property Key As String
    Public Property Name As String
    Public Property Block As String
    Public Property SH As String
    Public Property DK As String
    Public Property SL1 As String
    Public Property SLA As String
    Public Property DAI As String
    Public Property L1 As String
    Public Property L2 As String
    Public Property L3 As String
    Public Property L4 As String
    Public Property L5 As String
    Public Property L6 As String
    Public Property L7 As String
    Public Property Buoc As String
    Public Property A As String
    Public Property D As String
    Public Property H As String
    Public Property R As String
    Public Property M As String
    Public Property SV As String
    Public Property Max As Double
    Public Property Min As Double
    Public Property Distance As Double
    Public IsCounted As Boolean = False
    ''' <summary>
    ''' DT is the total length, DAI * SLA / 1000 rounded to one decimal: DAI 1235 and SLA 36 give
    ''' 44.5. TL is DK squared * 0.006165376 * DT, so DK 16 gives 256 * 0.006165376 * 44.5 ≈ 70.24.
    ''' </summary>
    Public Overloads Sub Convert()
        STT = SH
        DuongKinh = Dk
        ChieuDai = DAI
        OneCK = SL1
        ToanBo = SLA
        DT = Curves.ToString(Math.Round(DAI.ToDouble(0) * SLA.ToDouble(0) * 0.001, 1), 2)
        TL = Curves.ToString(((DuongKinh.ToDouble(0) ^ 2) * 0.006165376) * DT.ToDouble(0), 2)
    End Sub

    ''' <summary>
    ''' The argument order fixes the indices that ReadFrom reads: CauKien at 1 through M at 21, then
    ''' SV at 22 and A at 23. Adding a field means changing both methods and the length checks
    ''' there.
    ''' </summary>
    Public Sub SaveTo(obj As DBObject)
        Xdatas.AddXdata(obj, XName, CauKien, Key, Name, Block, SH, DK, SL1, SLA, DAI, L1, L2, L3, L4, L5, L6, L7, Buoc, D, H, R, M, SV, A)

    End Sub

    Public Shared Function ReadFrom(d As DBObject) As SteelInfor
        Dim xdtas = If(d.GetXDataForApplication(XName), d.GetXDataForApplication(XName))
        ' With no xdata, or fewer than 22 values, an empty record is returned and nothing is
        ' written back.
        If xdtas Is Nothing Then Return New SteelInfor
        Dim zs = xdtas.AsArray
        If zs.Length < 22 Then Return New SteelInfor
        Dim si = New SteelInfor
        si.CauKien = zs(1).Value.ToString
        si.Key = zs(2).Value.ToString
        si.Name = zs(3).Value.ToString
        si.Block = zs(4).Value.ToString
        si.SH = zs(5).Value.ToString
        si.DK = zs(6).Value.ToString
        si.SL1 = zs(7).Value.ToString
        si.SLA = zs(8).Value.ToString
        si.DAI = zs(9).Value.ToString
        si.L1 = zs(10).Value.ToString
        si.L2 = zs(11).Value.ToString
        si.L3 = zs(12).Value.ToString
        si.L4 = zs(13).Value.ToString
        si.L5 = zs(14).Value.ToString
        si.L6 = zs(15).Value.ToString
        si.L7 = zs(16).Value.ToString
        si.Buoc = zs(17).Value.ToString
        si.D = zs(18).Value.ToString
        si.H = zs(19).Value.ToString
        si.R = zs(20).Value.ToString
        si.M = zs(21).Value.ToString
        ' A is read only when the buffer has at least 24 values.
        If Not zs.Length < 24 Then
            si.A = zs(23).Value.ToString
        End If
        'Lenh cho ma moi
        If Not zs.Length < 23 Then
            si.SV = zs(22).Value.ToString
        Else
            si.Buoc = zs(16).Value.ToString
            si.D = zs(17).Value.ToString
            si.H = zs(18).Value.ToString
            si.R = zs(19).Value.ToString
            si.M = zs(20).Value.ToString
            si.SV = zs(21).Value.ToString
        End If
        si.Curve = TryCast(d, Curve)

        Dim checkCurve As Boolean = True
        Dim curve As Curve = TryCast(d, Curve)
        ' Only curves with a supported shape are measured; other objects are returned as they were
        ' read.
        If checkCurve AndAlso curve IsNot Nothing AndAlso SupportSteelDrawing.contains(si.Block) Then
            ' The clone is exploded, arcs are removed with a 0.1 tolerance, and the pieces are
            ' joined again, keeping the longest result. It is flattened only when it covers more
            ' than 65% of the original length. If this fails, afr stays the unmodified clone.
            Dim afr As Curve = curve.Clone
            Try
                'Tim duong cong chinh xac nhat.
                afr = Curves.TryCombine(Shop_Thep_Dam.AnalyzerLayers.RemoveArcs(Curves.Explode(afr).ToList(Of Curve)(Nothing), 0.1), False, 3).OfType(Of Curve).OrderBy(Function(x) x.Length).LastOrDefault

                If afr IsNot Nothing AndAlso (afr.Length > 0.65 * curve.Length) Then
                    afr = Shop_Thep_Dam.AnalyzerLayers.Flatten(afr)
                End If

            Catch ex As Exception

            End Try
            ' FindMatchSteel receives both the record and the measured curve for the straight and
            ' hooked shapes.
            If si.Block.Eq("TH.2") OrElse si.Block.Eq("TH.6") OrElse si.Block.Eq("TH.9") Then
                Shop_Thep_Dam.AnalyzerLayers.FindMatchSteel(si, afr)
            Else
                If si.Block.Eq("TH.3") Then
                    ' L2 is the width after aligning the longest side with X, and DAI is L2 + 2M.
                    ' L2 is then taken back from DAI, so both stay whole numbers: width 1234.6 and
                    ' M 160 give L2 1235 and DAI 1555.
                    Dim oa = Tao_Thep.Curves.AlignMaxLengthToXAxis(afr)
                    si.L2 = Math.Round(Tao_Thep.DBObjectCollectionExtensions.Width(oa), 0).ToString("0")
                    si.DAI = (si.L2.CDouble(0) + 2 * si.M.CDouble(0)).ToString("0")
                    si.L2 = (si.DAI.CDouble(0) - 2 * si.M.CDouble(0)).ToString("0")

                Else
                    ' For TH.14 and TH.16, which of these application names are present decides
                    ' which dimension the curve gives.
                    Dim xdtaMC = d.GetXDataForApplication(XMC)
                    Dim xdtaMB = d.GetXDataForApplication(XMB)
                    Dim xdtaMD = d.GetXDataForApplication(XMD)
                    If xdtaMB IsNot Nothing Then
                        If si.Block.Eq("TH.14") Then
                            Shop_Thep_Dam.AnalyzerLayers.FindMatchSteel(si, afr)
                        ElseIf si.Block.Eq("TH.16") Then
                            si.D = Tao_Thep.DoubleExtensions.RoundTo(Tao_Thep.DBObjectCollectionExtensions.Width(afr), 0).ToString("0")
                            si.DAI = (si.D.CDouble(0) * 3.14 + 2 * si.M.CDouble(0)).ToString("0")
                        End If
                    Else
                        ' Without XMB, a TH.16 curve's length becomes D, and DAI is D * 3.14 + 2M:
                        ' D 300 and M 100 give 942 + 200 = 1142.
                        If si.Block.Eq("TH.16") Then
                            si.D = Tao_Thep.DoubleExtensions.RoundTo(afr.Length, 0).ToString("0")
                            si.DAI = (si.D.CDouble(0) * 3.14 + 2 * si.M.CDouble(0)).ToString("0")
                        ElseIf si.Block.Eq("TH.14") Then

                            ' For TH.14, XMD sets L2 and XMC sets L1 from the curve length, and
                            ' DAI = 2*L1 + 2*L2 + 2*M uses the stored value of the other side.
                            If xdtaMD IsNot Nothing Then
                                si.L2 = Tao_Thep.DoubleExtensions.RoundTo(afr.Length, 0).ToString("0")
                                si.DAI = (si.L1.CDouble(0) * 2 + si.L2.CDouble(0) * 2 + 2 * si.M.CDouble(0)).ToString("0")
                            ElseIf xdtaMC IsNot Nothing Then
                                si.L1 = Tao_Thep.DoubleExtensions.RoundTo(afr.Length, 0).ToString("0")
                                si.DAI = (si.L1.CDouble(0) * 2 + si.L2.CDouble(0) * 2 + 2 * si.M.CDouble(0)).ToString("0")
                            End If
                        End If
                    End If

                End If
            End If
            ' Each supported curve read here has its xdata rewritten in its own document lock and
            ' transaction, and erased objects may be opened for this.
            If True Then
                Using docLock = Curs.Document.LockDocument
                    Using tr = Curs.Start(Nothing)
                        Dim obj = tr.GetObject(curve.ObjectId, OpenMode.ForWrite, True, False)

                        si.SaveTo(obj)
                        tr.Commit()
                    End Using
                End Using
            End If
        End If

        Return si
    End Function

    ''' <summary>
    ''' Adjusts DAI only when the corrected length differs by more than 1. DT and TL are then
    ''' recomputed without the rounding that Convert applies, and every value used must be numeric
    ''' for CDbl.
    ''' </summary>
    Friend Sub Hieu_Chinh_Chieu_Dai()
        Dim tmp = SteelInfor.Hieu_Chinh_Chieu_Daitk(DAI, DK)
        If tmp.Eq(DAI, 1) = False Then
            DAI = CStr(tmp)
            DT = CStr(CDbl(DAI) * CDbl(SLA) / 1000)
            TL = CStr((CDbl(DK) ^ 2) * 0.006165376 * CDbl(DT))

        End If
    End Sub

    ''' <summary>
    ''' Copies only SH, DK and the per-member count SL1.
    ''' </summary>
    Friend Function ToSteelItem() As Shop_Thep_Dam.SteelItem
        Dim s As New Shop_Thep_Dam.SteelItem()
        s.SH = Me.SH
        s.DK = Me.DK.CInt(0)
        s.SL = Me.SL1.CInt(0)

        Return s
    End Function

    ''' <summary>
    ''' A partial copy: Block, Key and the segment lengths are not carried over.
    ''' </summary>
    Friend Function Clone() As SteelInfor
        Return New SteelInfor With {
        .SH = Me.SH,            ' Mã hiệu
                .DK = Me.DK,            ' Đường kính
                .SL1 = Me.SL1,            ' Số lượng 1
                .SLA = Me.SLA,            ' Số lượng A
                .DAI = Me.DAI,            ' Chiều dài
                .CauKien = Me.CauKien,        ' Cầu kiện
                .Buoc = Me.Buoc,            ' Bước
                .A = Me.A                 ' Chiều dài A
    }
    End Function

    Public Property Image As Bitmap
    Public Property Image1 As Bitmap
    Public PlanCentroid As Point3d = Point3d.Origin
End Class
End Namespace

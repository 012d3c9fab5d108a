' Turns AutoCAD block references into steel records (SteelInfor) and stores those records on
' drawing objects. The first constructor reads a block's dynamic properties and attributes and
' derives the L fields, M, DK, SL1 and SLA. It then calls GetDAI to fill DAI and DT. The other two
' constructors copy values that are already held in a block's attributes. Convert fills the
' display properties, and SaveTo and ReadFrom write and read 22 values in the order of the XName
' xdata entry.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime


Namespace Tao_Thep
Public Class SteelInfor
    Public Const XCT As String = "MIVELIA.MBD.TCT"
    ''' <summary>
    ''' The first constructor adds its block reference here.
    ''' </summary>
    Public BRS As New List(Of BlockReference)
    Public LNS As New List(Of Line)
    Public Property RealName As String
    ''' <summary>
    ''' The RealName branches below are tested in order, and only the first match sets Block and the
    ''' L fields. GetDAI runs after DK is set, because it reads L1 to L5, M and DK.
    ''' </summary>
    Sub New(br As BlockReference, TenCK As String, SoluongCK As String, _RealName As String)
        BlockReference = br
        BRS.Add(br)
        RealName = _RealName
        Dim vL1 As Double = Math.Ceiling(br.DoubleProperty("L1", 0))
        Dim vL3 As Double = Math.Ceiling(br.DoubleProperty("L3", 0))
        Dim vL4 As Double = br.DoubleProperty("L4", 0)
        Dim vL5 As Double = br.DoubleProperty("L5", 0)
        Dim D1 As Double = br.DoubleProperty("D1", 0)
        Dim D2 As Double = br.DoubleProperty("D2", 0)
        Dim C1 As Double = br.DoubleProperty("C1", 0)
        Dim C2 As Double = br.DoubleProperty("C2", 0)
        Dim SMT As Double = ToDouble(br.Attribute("M", Nothing), 0)
        ' The DKT attribute, passed through the Rem and SplitToDouble helpers, gives a list of
        ' numbers. D0 is its first value and Dx its last, so a list with one value gives both the
        ' same number.
        Dim DKT As List(Of Double) = br.Attribute("DKT", Nothing).[Rem]({"%%C", "%%c", "d"}).SplitToDouble({"a", "A", "@"})
        Dim D0 As Double = DKT.FirstOrDefault
        Dim Dx As Double = DKT.LastOrDefault
        ' Replacing a zero Dx keeps the SL1 division below from dividing by zero.
        If Dx = 0 Then Dx = -1
        If Me.RealName.Any("THEP-LOAI 1") Then
            Block = "TH.2"
            ' Round with step 1 is a ceiling to a whole number, so L1 = 120.3 and L3 = 80 give L2
            ' = "201".
            L2 = Round(vL1 + vL3, 1).ToString
            ' When the M attribute is not positive, M falls back to ten times D0, so D0 = 12 gives
            ' "120".
            M = If(SMT > 0, SMT, 10 * D0).ToString("0")
        ElseIf Me.RealName.Any("THEP-LOAI 2") Then
            Block = "TH.9"
            L1 = vL4.ToString
            L2 = Round(vL1 + vL3, 1).ToString
            L3 = vL5.ToString
        ElseIf Me.RealName.Any("THEP-LOAI 3") Then
            Block = "TH.3"
            L2 = Round(vL1 + vL3, 1).ToString
            M = If(SMT > 0, SMT, 10 * D0).ToString("0")
        ElseIf Me.RealName.Any("THEP-LOAI 4") Then
            Block = "TH.70"
            L1 = Round(vL1 + vL3, 1).ToString
            L2 = Round(vL4, 1).ToString
            L3 = Round(vL5, 1).ToString
            L4 = Round(C1, 1).ToString
            L5 = Round(C2, 1).ToString
            ' LEG1 and LEG2 are set only in this branch, and SaveTo does not write them.
            LEG1 = br.Property("leg1", Nothing)
            LEG2 = br.Property("leg2", Nothing)
        End If
        DK = D0.ToString
        Me.GetDAI()
        CauKien = TenCK
        Key = Block.Replace(".", "_")
        Name = Block
        SH = If(br.Attribute("SH", Nothing) <> "", br.Attribute("SH", Nothing), br.Attribute("KHT", Nothing))
        DK = D0.ToString
        ' The count is the ceiling of (D1 + D2) / Dx, so 1000 + 500 over 200 = 7.5 gives SL1 =
        ' "8". With SoluongCK = "3", SLA becomes "24".
        SL1 = Math.Ceiling(((D1 + D2) / Dx)).ToString
        SLA = (ToDouble(SL1, 0) * ToDouble(SoluongCK, 0)).ToString
    End Sub
    ''' <summary>
    ''' Builds DAI from the stored L fields, then passes it through Hieu_Chinh_Chieu_Daitk. The
    ''' first branch sets DT to the unadjusted L2, while the other branches set DT to the adjusted
    ''' DAI.
    ''' </summary>
    Public Sub GetDAI()
        If Me.RealName.Any("THEP-LOAI 1") Then
            DAI = L2
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, ToDouble(DK, 0)).ToString
            DT = L2
        ElseIf Me.RealName.Any("THEP-LOAI 2") Then
            DAI = Round(ToDouble(L1, 0) + ToDouble(L2, 0) + ToDouble(L3, 0), 1).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, ToDouble(DK, 0)).ToString
            DT = DAI
        ElseIf Me.RealName.Any("THEP-LOAI 3") Then
            ' The third type counts M twice, so L2 = 200 and M = 120 give DAI = 440 before
            ' adjustment.
            DAI = Round(ToDouble(L2, 0) + 2 * ToDouble(M, 0), 1).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, ToDouble(DK, 0)).ToString
            DT = DAI
        ElseIf Me.RealName.Any("THEP-LOAI 4") Then
            DAI = Round(ToDouble(L1, 0) + ToDouble(L2, 0) + ToDouble(L3, 0) + _
                    ToDouble(L4, 0) + ToDouble(L5, 0), 1).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, ToDouble(DK, 0)).ToString
            DT = DAI
        End If
    End Sub
    ''' <summary>
    ''' Uses the RealName argument, not the property. It replaces L2 (L1 for the fourth type) with
    ''' l1l3 rounded up to a multiple of 5, then recomputes DAI. For the first type it updates only
    ''' L2 and DT, and DAI stays unchanged.
    ''' </summary>
    Public Sub UpdateThepLoai(RealName As String, l1l3 As Double)
        If RealName.Any("THEP-LOAI 1") Then
            L2 = Round(l1l3).ToString
            DT = L2
        ElseIf RealName.Any("THEP-LOAI 2") Then
            L2 = Round(l1l3).ToString
            ' Unlike GetDAI, only the other lengths go through a whole-number ceiling here. The
            ' new L2 is then added to them.
            DAI = (ToDouble(L2, 0) + Round(ToDouble(L1, 0) + ToDouble(L3, 0), 1)).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, ToDouble(DK, 0)).ToString
            DT = DAI
        ElseIf RealName.Any("THEP-LOAI 3") Then
            L2 = Round(l1l3).ToString
            DAI = (ToDouble(L2, 0) + Round(2 * ToDouble(M, 0), 1)).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, ToDouble(DK, 0)).ToString
            DT = DAI
        ElseIf RealName.Any("THEP-LOAI 4") Then
            L1 = Round(l1l3).ToString
            DAI = (ToDouble(L1, 0) + Round(ToDouble(L2, 0) + ToDouble(L3, 0) + _
                ToDouble(L4, 0) + ToDouble(L5, 0), 1)).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(DAI, ToDouble(DK, 0)).ToString
            DT = DAI
        End If
    End Sub
    ''' <summary>
    ''' Rounds up to the next multiple of d, so Round(123.2) = 5 × Ceiling(24.64) = 125. A negative
    ''' value such as -7.5 with step 1 gives -7.
    ''' </summary>
    Public Shared Function Round(dai As Double, Optional d As Double = 5) As Double
        Return d * Math.Ceiling(dai / d)
    End Function

    ''' <summary>
    ''' Set by the first and third constructors only.
    ''' </summary>
    Public BlockReference As BlockReference
    ''' <summary>
    ''' ReadFrom uses this constructor, both for a record it fills and for its empty fallback.
    ''' </summary>
    Public Sub New()
    End Sub
    Public LEG1 As Object = Nothing, LEG2 As Object = Nothing
    ''' <summary>
    ''' Copies the values already stored in an existing block's attributes. SH falls back to the STT
    ''' attribute when SH is blank.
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
        D = br.Attribute("D", Nothing)
        H = br.Attribute("H", Nothing)
        R = br.Attribute("R", Nothing)
        M = br.Attribute("M", Nothing)
        SV = br.Attribute("SV", Nothing)
    End Sub
    ''' <summary>
    ''' Opens each attribute for read in the caller's transaction. Only the first attribute with a
    ''' given tag is kept, and tags are compared without regard to case. The display properties come
    ''' from the SH, DK, DAI, SL1, SLA, DT and TL tags, and a missing tag gives an empty string.
    ''' </summary>
    Sub New(br As BlockReference, tr As Transaction)
        BlockReference = br
        For Each i In br.AttributeCollection
            Dim idnext As ObjectId = i
            Dim attRef As AttributeReference = TryCast(tr.GetObject(idnext, OpenMode.ForRead), AttributeReference)
            If Not attRef Is Nothing Then
                If Not Attributes.ContainsKey(attRef.Tag) Then
                    If Not AttributeIDs.ContainsKey(attRef.Tag) Then
                        Attributes.Add(attRef.Tag, attRef.TextString)
                        AttributeIDs.Add(attRef.Tag, idnext)
                    End If
                End If
            End If
        Next
        STT = If(Attributes.ContainsKey("SH"), Attributes("SH"), "")
        DuongKinh = If(Attributes.ContainsKey("DK"), Attributes("DK"), "")
        ChieuDai = If(Attributes.ContainsKey("DAI"), Attributes("DAI"), "")
        OneCK = If(Attributes.ContainsKey("SL1"), Attributes("SL1"), "")
        ToanBo = If(Attributes.ContainsKey("SLA"), Attributes("SLA"), "")
        TongChieuDai = If(Attributes.ContainsKey("DT"), Attributes("DT"), "")
        TrongLuong = If(Attributes.ContainsKey("TL"), Attributes("TL"), "")
    End Sub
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
    Public Property D As String
    Public Property H As String
    Public Property R As String
    Public Property M As String
    Public Property SV As String

    ''' <summary>
    ''' Both dictionaries ignore case, so "dk" and "DK" count as one key.
    ''' </summary>
    Public Attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public AttributeIDs As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)

    Property Image As Drawing.Bitmap

    ''' <summary>
    ''' Copies the short fields into the display properties, then derives DT and TL. For example,
    ''' DAI = 6000 and SLA = 10 give DT = 6000 × 10 × 0.001 = "60.000". DK = 16 then gives TL = 256
    ''' × 0.006165376 × 60, which is about 94.70.
    ''' </summary>
    Public Sub Convert()
        STT = SH
        DuongKinh = DK
        ChieuDai = DAI
        OneCK = SL1
        ToanBo = SLA
        DT = DoubleExtensions.ToString(ToDouble(DAI, 0) * ToDouble(SLA, 0) * 0.001, 3)
        TL = DoubleExtensions.ToString(((ToDouble(DuongKinh, 0) ^ 2 * 0.006165376) * ToDouble(DT, 0)), 2)
    End Sub


#Region "Xdata"
    Public Const XName As String = "MIVELIA.VHH.TTH"
    ''' <summary>
    ''' Writes 22 values in a fixed order. ReadFrom reads them back by position, so the two lists
    ''' must change together.
    ''' </summary>
    Public Sub SaveTo(d As DBObject)
        Xdatas.AddXdata(d, XName, _
                            CauKien, _
                            Key, Name, Block, SH, DK, SL1, SLA, DAI, L1, L2, L3, L4, L5, L6, L7, Buoc, Me.D, H, R, M, SV)
    End Sub
    ''' <summary>
    ''' Index 0 of the buffer is skipped, and indexes 1 to 22 follow the order used by SaveTo. When
    ''' there is no xdata under XName, or fewer than 23 entries, the result is a new SteelInfor with
    ''' every property unset.
    ''' </summary>
    Public Shared Function ReadFrom(d As DBObject) As SteelInfor
        Dim rb As ResultBuffer = d.GetXDataForApplication(XName)
        If rb IsNot Nothing Then
            Dim arr = rb.AsArray
            If arr.Length >= 23 Then
                Dim Steel As New SteelInfor
                Steel.CauKien = arr(1).Value.ToString
                Steel.Key = arr(2).Value.ToString
                Steel.Name = arr(3).Value.ToString
                Steel.Block = arr(4).Value.ToString
                Steel.SH = arr(5).Value.ToString
                Steel.DK = arr(6).Value.ToString
                Steel.SL1 = arr(7).Value.ToString
                Steel.SLA = arr(8).Value.ToString
                Steel.DAI = arr(9).Value.ToString
                Steel.L1 = arr(10).Value.ToString
                Steel.L2 = arr(11).Value.ToString
                Steel.L3 = arr(12).Value.ToString
                Steel.L4 = arr(13).Value.ToString
                Steel.L5 = arr(14).Value.ToString
                Steel.L6 = arr(15).Value.ToString
                Steel.L7 = arr(16).Value.ToString
                Steel.Buoc = arr(17).Value.ToString
                Steel.D = arr(18).Value.ToString
                Steel.H = arr(19).Value.ToString
                Steel.R = arr(20).Value.ToString
                Steel.M = arr(21).Value.ToString
                Steel.SV = arr(22).Value.ToString
                Return Steel
            End If
        End If
        Return New SteelInfor
    End Function
#End Region

    ''' <summary>
    ''' Lengths of 11700 or less, or with tD below 10, come back unchanged. Otherwise it adds 30 ×
    ''' tD once for each n, where n = Int((tL - 30 × tD - 1) / (11700 - 30 × tD)). For example, tL =
    ''' 25000 and tD = 20 give n = Int(24399 / 11100) = 2, so the result is "26200". tL must be
    ''' numeric text for CDbl.
    ''' </summary>
    Public Shared Function Hieu_Chinh_Chieu_Daitk(tL As String, tD As Decimal) As String
        If CDbl(tL) <= 11700 Or tD < 10 Then Return tL
        Dim L1 As Double = 30 * tD
        Dim n As Double = Int((CDbl(tL) - L1 - 1) / (11700 - L1))
        Dim L2 As Double = L1 * n
        Return CStr(CDbl(tL) + L2)
    End Function
End Class
End Namespace

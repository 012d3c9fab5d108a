' Builds and carries the schedule values for one steel bar drawn as an AutoCAD block. One
' constructor derives them from a shape block's dynamic properties and attributes, another copies
' them from a block whose attributes already hold them, and a third reads raw attribute tags
' through a transaction. GetDAI and UpdateThepLoai round lengths up with Round, pass them through
' Hieu_Chinh_Chieu_Daitk into DAI, and copy the result into DT. Convert then fills the display
' fields and computes total length and weight. SaveTo and ReadFrom round-trip the fields through
' xdata under XName in a fixed positional order.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.Windows
Imports System.Drawing

Namespace Mat_bang_dam
Public Class SteelInfor

    ''' <summary>
    ''' Derives the row from a shape block. RealName picks one of four THEP-LOAI layouts, and each
    ''' layout decides which of Block, L1 to L5 and M are filled, leaving the rest Nothing. SL1 and
    ''' SLA come from the spacing and the member count, and DAI and DT come from GetDAI.
    ''' </summary>
    Public Sub New(br As BlockReference, TenCK As String, SoluongCK As String, _RealName As String)
        Me.BlockReference = br
        Me.BRS.Add(br)
        Me.RealName = _RealName
        ' L1 and L3 are each rounded up to a whole number before they are summed into the main
        ' span.
        Dim ndauL1 As Double = Math.Ceiling(br.DoubleProperty("L1"))

        Dim dauL3 As Double = Math.Ceiling(br.DoubleProperty("L3"))

        Dim L4 As Double = br.DoubleProperty("L4")
        Dim L5 As Double = br.DoubleProperty("L5")
        Dim D1 As Double = br.DoubleProperty("D1")
        Dim D2 As Double = br.DoubleProperty("D2")
        Dim C1 As Double = br.DoubleProperty("C1")
        Dim C2 As Double = br.DoubleProperty("C2")

        Dim M As Double = br.Attribute("M").ToDouble()

        Dim DKTD As List(Of Double)
        DKTD = br.Attribute("DKT").[Rem]("%%C", "%%c", "d").SplitToDouble("a", "A", "@")

        ' DK is the first number parsed from DKT and L_Size is the last, so a single number sets
        ' both and no numbers leave both at 0.
        Dim DK As Double = DKTD.FirstOrDefault()
        Dim L_Size As Double = DKTD.LastOrDefault()
        ' A zero spacing becomes -1 so the SL1 division never divides by zero.
        If L_Size = 0.0 Then L_Size = -1

        If Me.RealName.Any("THEP-LOAI 1") Then
            Me.Block = "TH.2"
            Me.L2 = Round(ndauL1 + dauL3, 1).ToString()

            ' An M attribute of 0 or less falls back to ten times the diameter, so DK 12 gives
            ' "120".
            Me.M = If(M > 0, M, 10.0 * DK).ToString("0")
        ElseIf Me.RealName.Any("THEP-LOAI 2") Then
            Me.Block = "TH.9"
            Me.L1 = L4.ToString()
            Me.L2 = Round(ndauL1 + dauL3, 1).ToString()
            Me.L3 = L5.ToString()
        ElseIf Me.RealName.Any("THEP-LOAI 3") Then
            Me.Block = "TH.3"
            Me.L2 = Round(ndauL1 + dauL3, 1).ToString()
            Me.M = If(M > 0, M, 10.0 * DK).ToString("0")
        ElseIf Me.RealName.Any("THEP-LOAI 4") Then
            Me.Block = "TH.70"
            Me.L1 = Round(ndauL1 + dauL3, 1).ToString()
            Me.L2 = Round(L4, 1).ToString()
            Me.L3 = Round(L5, 1).ToString()
            Me.L4 = Round(C1, 1).ToString()
            Me.L5 = Round(C2, 1).ToString()

            Me.LEG1 = br.Property("leg1")
            Me.LEG2 = br.Property("leg2")
        End If
        ' DK must be set before GetDAI, which reads it for the length correction.
        Me.DK = DK.ToString()
        Me.GetDAI()

        Me.CauKien = TenCK
        ' For example, Block "TH.70" gives Key "TH_70".
        Me.Key = Me.Block.Replace(".", "_")
        Me.Name = Me.Block
        ' An empty SH attribute falls back to KHT.
        Me.SH = If(br.Attribute("SH") = "", br.Attribute("KHT"), br.Attribute("SH"))
        Me.DK = DK.ToString()
        ' Bars per member is the span over the spacing, rounded up. D1+D2 = 3000 with L_Size 200
        ' gives 15, and SoluongCK "4" then gives SLA 60.
        Me.SL1 = Math.Ceiling((D1 + D2) / L_Size).ToString()
        Me.SLA = (Me.SL1.ToDouble() * SoluongCK.ToDouble()).ToString()

    End Sub
    ''' <summary>
    ''' Lengths up to 11700, or diameters under 10, pass through unchanged. Otherwise Δ = 30·tD is
    ''' added h times, where h = Int((tL − Δ − 1) / (11700 − Δ)). For example, tL 25000 and tD 20
    ''' give Δ 600 and h = Int(24399 / 11100) = 2, for a result of 26200. The first branch returns
    ''' the Decimal and the second a Double, both boxed as Object.
    ''' </summary>
    Public Shared Function Hieu_Chinh_Chieu_Daitk(tL As Decimal, tD As Decimal) As Object
        Const kTD As Integer = 11700
        If tL <= kTD Or tD < 10 Then
            Return tL
        End If
        Dim DeltaL238 As Double = 30.0 * tD
        Dim h As Double = Int((tL - DeltaL238 - 1) / (kTD - DeltaL238))

        Dim Delta As Double = DeltaL238 * h
        Return CDbl(tL) + Delta
    End Function
    ''' <summary>
    ''' Sums the segments the constructor filled for this type and rounds the sum up to a whole
    ''' number. It then corrects the sum with DK and copies the result into DT. A RealName that
    ''' matches no label leaves DAI and DT untouched.
    ''' </summary>
    Public Sub GetDAI()
        If Me.RealName.Any("THEP-LOAI 1") Then
            DAI = L2
            DAI = Hieu_Chinh_Chieu_Daitk(CDec(DAI), CDec(DK.ToDouble())).ToString()
            DT = DAI
        ElseIf Me.RealName.Any("THEP-LOAI 2") Then
            DAI = Round(L1.ToDouble() + L2.ToDouble() + L3.ToDouble(), 1).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(CDec(DAI), CDec(DK.ToDouble())).ToString()
            DT = DAI
        ElseIf Me.RealName.Any("THEP-LOAI 3") Then
            ' Type 3 adds M at both ends, so L2 1200 with M 120 gives 1440.
            DAI = Round(L2.ToDouble() + 2 * M.ToDouble(), 1).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(CDec(DAI), CDec(DK.ToDouble())).ToString()
            DT = DAI
        ElseIf Me.RealName.Any("THEP-LOAI 4") Then
            DAI = Round(L1.ToDouble() + L2.ToDouble() + L3.ToDouble() + L4.ToDouble() + L5.ToDouble(), 1).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(CDec(DAI), CDec(DK.ToDouble())).ToString()
            DT = DAI
        End If
    End Sub

    ''' <summary>
    ''' Replaces the main span with l1l3 rounded up to a multiple of 5, so 1232 becomes 1235, and
    ''' recomputes DAI and DT from the other segments. The branch follows the RealName argument, not
    ''' the property. DK and the type's other segments or M must already be set.
    ''' </summary>
    Public Sub UpdateThepLoai(ByVal RealName As String, ByVal l1l3 As Double)
        If RealName.Any("THEP-LOAI 1") Then
            L2 = Round(l1l3, 5.0).ToString()
            DAI = L2
            DAI = Hieu_Chinh_Chieu_Daitk(CDec(DAI), CDec(DK.ToDouble())).ToString()
            DT = DAI

        ElseIf RealName.Any("THEP-LOAI 2") Then
            L2 = Round(l1l3, 5.0).ToString()
            DAI = (L2.ToDouble() + Round(L1.ToDouble() + L3.ToDouble(), 1)).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(CDec(DAI), CDec(DK.ToDouble())).ToString()
            DT = DAI

        ElseIf RealName.Any("THEP-LOAI 3") Then
            L2 = Round(l1l3, 5.0).ToString()
            DAI = (L2.ToDouble() + Round(2 * M.ToDouble(), 1)).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(CDec(DAI), CDec(DK.ToDouble())).ToString()
            DT = DAI

        ElseIf RealName.Any("THEP-LOAI 4") Then
            ' Type 4 keeps its main span in L1 rather than L2.
            L1 = Round(l1l3, 5.0).ToString()
            DAI = (L1.ToDouble() + Round(L2.ToDouble() + L3.ToDouble() + L4.ToDouble() + L5.ToDouble(), 1)).ToString
            DAI = Hieu_Chinh_Chieu_Daitk(CDec(DAI), CDec(DK.ToDouble())).ToString()
            DT = DAI

        End If
    End Sub

    ''' <summary>
    ''' Always rounds up to a multiple of d: Round(1232, 5) is 1235 and Round(1232.2, 1) is 1233. A
    ''' d of 1 therefore means whole numbers, not one decimal place.
    ''' </summary>
    Public Shared Function Round(dai As Double, Optional d As Double = 5) As Double
        Return d * Math.Ceiling(dai / d)
    End Function

    ''' <summary>
    ''' Copies an existing row by attribute tag, with Block, Name and Key taken from the block's
    ''' name. An empty SH falls back to STT.
    ''' </summary>
    Public Sub New(br As BlockReference, TenCK As String)
        Me.CauKien = TenCK
        Me.Key = br.RealName().Replace(".", "_")
        Me.Name = br.RealName()
        Me.Block = br.RealName()

        Me.SH = If(br.Attribute("SH") = "", br.Attribute("STT"), br.Attribute("SH"))
        Me.DK = br.Attribute("DK")
        Me.SL1 = br.Attribute("SL1")
        Me.SLA = br.Attribute("SLA")
        Me.DAI = br.Attribute("DAI")
        Me.DT = br.Attribute("DT")
        Me.L1 = br.Attribute("L1")
        Me.L2 = br.Attribute("L2")
        Me.L3 = br.Attribute("L3")
        Me.L4 = br.Attribute("L4")
        Me.L5 = br.Attribute("L5")
        Me.L6 = br.Attribute("L6")
        Me.Buoc = br.Attribute("Buoc")
        Me.D = br.Attribute("D")
        Me.H = br.Attribute("H")
        Me.R = br.Attribute("R")
        Me.M = br.Attribute("M")
        Me.SV = br.Attribute("SV")
    End Sub

    ''' <summary>
    ''' ReadFrom uses this to build an item field by field.
    ''' </summary>
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Cập nhật thông tin của một block từ AutoCAD
    ''' </summary>
    ''' <param name="br">Block</param>
    ''' <param name="tr">Transaction</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal br As BlockReference, ByVal tr As Transaction)
        Me.BlockReference = br
        ' Only the first attribute for each tag is kept. Both dictionaries ignore case, so "SH"
        ' and "sh" count as one tag.
        For Each id As ObjectId In br.AttributeCollection
            Dim att As AttributeReference = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeReference)
            If att IsNot Nothing Then
                If Not Attributes.ContainsKey(att.Tag) AndAlso Not AttributeIDs.ContainsKey(att.Tag) Then
                    Attributes.Add(att.Tag, att.TextString)
                    AttributeIDs.Add(att.Tag, id)
                End If
            End If
        Next
        ' A missing tag leaves its display field as an empty string.
        STT = If(Attributes.ContainsKey("SH"), Attributes("SH"), "")
        DuongKinh = If(Attributes.ContainsKey("DK"), Attributes("DK"), "")
        ChieuDai = If(Attributes.ContainsKey("DAI"), Attributes("DAI"), "")
        OneCK = If(Attributes.ContainsKey("SL1"), Attributes("SL1"), "")
        ToanBo = If(Attributes.ContainsKey("SLA"), Attributes("SLA"), "")
        TongChieuDai = If(Attributes.ContainsKey("DT"), Attributes("DT"), "")
        TrongLuong = If(Attributes.ContainsKey("TL"), Attributes("TL"), "")
    End Sub
    Public Const XCT As String = "MIVELIA.MBD.TCT"
    ''' <summary>
    ''' The application name under which SaveTo writes the xdata and ReadFrom looks it up.
    ''' </summary>
    Public Const XName As String = "MIVELIA.MBD.TTH"

    ''' <summary>
    ''' The derived-row constructor adds its source block here.
    ''' </summary>
    Public BRS As New List(Of BlockReference)
    Public LNS As New List(Of Line)

    Public BlockReference As BlockReference
    Public Attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public AttributeIDs As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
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
    Public Property RealName As String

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
    Public Property Max As Double
    Public Property Min As Double
    Public Property Distance As Double
    Public IsCounted As Boolean = False
    Public Property Image As Bitmap
    Public Property Image1 As Bitmap
    Public PlanCentroid As Point3d = Point3d.Origin
    Public LEG1 As Object = Nothing
    Public LEG2 As Object = Nothing
    ''' <summary>
    ''' Copies the row fields into the display fields. DT becomes DAI times SLA times 0.001, rounded
    ''' to one decimal, so DAI 2400 and SLA 10 give 24. TL becomes DK squared times 0.006165376
    ''' times DT, so DK 10 gives about 14.8. DAI, SLA and DK must already be set.
    ''' </summary>
    Public Sub Convert()
        Me.STT = Me.SH
        Me.DuongKinh = Me.DK
        Me.ChieuDai = Me.DAI
        Me.OneCK = Me.SL1
        Me.ToanBo = Me.SLA
        Me.DT = Math.Round((Me.DAI.ToDouble() * Me.SLA.ToDouble() * 0.001), 1).ToString(3)
        Me.TL = (Me.DuongKinh.ToDouble() ^ 2 * 0.006165376 * Me.DT.ToDouble()).ToString(2)
    End Sub
    Public Sub SaveTo(ByVal d As DBObject)
        ' The argument order is the positional layout that ReadFrom indexes from 1, so a field
        ' added, removed or moved here must be matched there.
        Xdatas.AddXdata(d, XName, Me.CauKien, Me.Key, Me.Name, Me.Block, Me.SH, Me.DK, Me.SL1, Me.SLA, Me.DAI, Me.L1, Me.L2, Me.L3, Me.L4, Me.L5, Me.L6, Me.L7, Me.Buoc, Me.D, Me.H, Me.R, Me.M, Me.SV)
    End Sub

    ''' <summary>
    ''' Đoc thông tin đã lưu từ file dwg
    ''' </summary>
    ''' <param name="d">Entity</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReadFrom(ByVal d As DBObject) As SteelInfor
        ' Returns a blank SteelInfor, never Nothing, when the object has no xdata under XName or
        ' fewer than 22 entries.
        Dim rbF = d.GetXDataForApplication(SteelInfor.XName)
        If rbF IsNot Nothing Then
            Dim data = rbF.AsArray()
            If data.Length >= 22 Then
                ' An older 22-entry record has no L7, so Buoc to SV sit one slot lower there.
                Dim k As Integer = If(data.Length >= 23, 1, 0)
                Dim item As New SteelInfor()
                ' Index 0 is skipped, and the fields start at 1 in the order SaveTo writes them.
                item.CauKien = data(1).Value.ToString()
                item.Key = data(2).Value.ToString()
                item.Name = data(3).Value.ToString()
                item.Block = data(4).Value.ToString()
                item.SH = data(5).Value.ToString()
                item.DK = data(6).Value.ToString()
                item.SL1 = data(7).Value.ToString()
                item.SLA = data(8).Value.ToString()
                item.DAI = data(9).Value.ToString()
                item.L1 = data(10).Value.ToString()
                item.L2 = data(11).Value.ToString()
                item.L3 = data(12).Value.ToString()
                item.L4 = data(13).Value.ToString()
                item.L5 = data(14).Value.ToString()
                item.L6 = data(15).Value.ToString()
                item.L7 = data(16).Value.ToString()
                item.Buoc = data(16 + k).Value.ToString()
                item.D = data(17 + k).Value.ToString()
                item.H = data(18 + k).Value.ToString()
                item.R = data(19 + k).Value.ToString()
                item.M = data(20 + k).Value.ToString()
                item.SV = data(21 + k).Value.ToString()

                Return item
            End If
        End If
        Return New SteelInfor
    End Function

End Class
End Namespace

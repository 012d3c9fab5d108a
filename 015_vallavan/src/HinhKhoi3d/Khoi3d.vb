' Models a building element of one of several shapes and stores it as extended data on an AutoCAD
' curve. The shapes are a box, a cylinder, five- and six-sided prisms, a slab with a frustum on
' top, that form topped by a raised block, and an undetermined shape given by S and D. ReadFrom
' rebuilds an instance from the xdata. When asked, it also re-measures the dimensions from the
' curve's vertices, recomputes Volumn and VanKhuon, and writes them back through SaveTo. DrawCurve
' emits plan outlines and DrawMBMC emits profile outlines, and ReadFrom indexes vertices in
' exactly their order, so drawing and reading must change together. Eq compares instances by
' dimension, and GetMarkup builds the label texts placed on the curve.
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Tao_Thep
Imports vallavan.sxBasic

Imports sx = Autodesk.AutoCAD.DatabaseServices

Namespace HinhKhoi3d
''' <summary>
''' Holds identity fields, the shape in LoaiKhoi and the dimensions that shape uses. BlockTH lists
''' the relevant dimension names per shape, and Eq compares exactly those names. SupportSteelDrawing
''' lists the shapes ReadFrom re-measures. Dimensions, Volumn and VanKhuon are in drawing units,
''' which GetMarkup scales by 1e-6 and 1e-9 into square and cubic metres, so millimetres are
''' assumed.
''' </summary>
Public Class Khoi3d
    'STT	Cau kien	SL	L1/D	H1	H2	H3	B1	B2	B3	V1	V2	V3	V4	Dai	Chieu dai	 Chieu cao     	  Chieu rong
    'Block	LH	SH	DK	SL1	 Dai	L1	L2	L3	  H  	H1	H2	H3	B1	B2	B3	D	R	S	M	V	V1	V2	V3	V4	LMD	Xmd	Xmb	Xmc	Xdd	Xdb	                   	Y	X	Nhom
    '     CẤU KIỆN								Hình dạng cấu kiện		trọng lượng

    '================================================
    Public Shared Property SupportSteelDrawing As New List(Of Khoi3dType) From {Khoi3dType.HinhHopChuNhat, Khoi3dType.HinhMong, Khoi3dType.HinhMongDon, Khoi3dType.HinhTruTron,
        Khoi3dType.KhongXacDinh, Khoi3dType.Hinh5Canh, Khoi3dType.Hinh6Canh}
    '================================================
    Public Shared BlockTH As New Dictionary(Of Khoi3dType, List(Of String)) From {
        {Khoi3dType.HinhHopChuNhat, New List(Of String) From {"L1", "L2", "H"}},
          {Khoi3dType.HinhMong, New List(Of String) From {"B1", "B2", "B3", "L1", "L2", "L3", "H1", "H2"}},
        {Khoi3dType.HinhMongDon, New List(Of String) From {"B1", "B2", "B3", "L1", "L2", "L3", "H1", "H2", "H3", "V1", "V2", "V3", "V4"}},
        {Khoi3dType.HinhTruTron, New List(Of String) From {"D", "H"}},
        {Khoi3dType.Hinh5Canh, New List(Of String) From {"L1", "L2", "H", "V1", "V2"}},
         {Khoi3dType.Hinh6Canh, New List(Of String) From {"L1", "L2", "H", "V1", "V2", "V3", "V4"}},
         {Khoi3dType.KhongXacDinh, New List(Of String) From {"D", "S"}}
}
    '================================================
    '''PROPERTY
    '''
    Public Property STT As String
    Public Property CauKien As String = ""
    ''' <summary>
    ''' Derived, and assignments are ignored. The Double quotient SLA / SL1 is converted to Integer
    ''' on return, so 6 / 2 gives 3, while 5 / 2 = 2.5 rounds to the even value 2.
    ''' </summary>
    Public Property SLCauKien As Integer
        Get
            ' Uses floating division, so the result is a fraction until converted.
            Return SLA / SL1
        End Get
        Set(value As Integer)

        End Set
    End Property
    ''' <summary>
    ''' Recomputed by ReadFrom from the dimensions of the current shape and stored by SaveTo as its
    ''' second value.
    ''' </summary>
    Public Property Volumn As Double = 0
    ''' <summary>
    ''' Side-surface area computed together with Volumn. It is the last value SaveTo writes, and
    ''' ReadFrom reads it only when the xdata has more than 28 entries.
    ''' </summary>
    Public Property VanKhuon As Double = 0

    Public Property Name As String = ""
    ''' <summary>
    ''' Receives the shape-type text from the xdata, which ReadFrom then parses into LoaiKhoi.
    ''' </summary>
    Public Property Block As String = ""
    Public Property LoaiKhoi As Khoi3dType = Khoi3dType.KhongXacDinh
    Public Property GhiChu As String = ""
    Public Property SH As String = ""
    Public Property DK As String = ""
    ''' <summary>
    ''' SL1 and SLA both default to 1, so SLA / SL1 in SLCauKien and GetMarkup starts at 1.
    ''' </summary>
    Public Property SL1 As Integer = 1
    Public Property SLA As Integer = 1
    Public Property DAI As String = ""
    ''' <summary>
    ''' L1, L2 and L3 split the length along x in plan. For the stepped shapes their sum is the full
    ''' length and L2 is the middle part under the top face. For the box and prisms, L1 runs along y
    ''' in DrawCurve.
    ''' </summary>
    Public Property L1 As Double = 0
    Public Property L2 As Double = 0
    Public Property L3 As Double = 0

    ''' <summary>
    ''' B1, B2 and B3 split the width along y of the stepped shapes, with B2 the middle part under
    ''' the top face.
    ''' </summary>
    Public Property B1 As Double = 0
    Public Property B2 As Double = 0
    Public Property B3 As Double = 0


    ''' <summary>
    ''' Tier heights of the stepped shapes: H1 for the slab, H2 for the frustum, and H3 for the
    ''' raised block.
    ''' </summary>
    Public Property H1 As Double = 0
    Public Property H2 As Double = 0
    Public Property H3 As Double = 0

    ''' <summary>
    ''' Diameter of the cylinder. For KhongXacDinh it is multiplied by S to give Volumn.
    ''' </summary>
    Public Property D As Double = 0

    ''' <summary>
    ''' Height used by the box, cylinder and five- and six-sided prisms.
    ''' </summary>
    Public Property H As Double = 0
    Public Property R As Double = 0
    Public Property M As Double = 0
    Public Property S As Double = 0
    Public Property V As Double = 0

    ''' <summary>
    ''' For the prisms these are corner cut sizes. For the stepped shape with a raised block they
    ''' are the ledge widths between the frustum top and the block footprint.
    ''' </summary>
    Public Property V1 As Double = 0
    Public Property V2 As Double = 0
    Public Property V3 As Double = 0
    Public Property V4 As Double = 0

    Public Property Image As Bitmap

    ''' <summary>
    ''' The curve this instance was read from. GetMarkup places its texts from this curve's bounds,
    ''' so it must be set first.
    ''' </summary>
    Public Property Curve As sx.Curve
#Region "Xdata"
    ''' <summary>
    ''' Prefix of the three marker names below. DrawCurve also writes it as a marker on the raised
    ''' block's footprint.
    ''' </summary>
    Public Const XCT As String = "MIVELIA.HK3.TCT" 'hoan thanh ve
    ''' <summary>
    ''' Application name under which SaveTo writes and ReadFrom reads the element's values.
    ''' </summary>
    Public Const XName = "MIVELIA.HK3.TTH"
    ''' <summary>
    ''' Which of these markers a curve carries decides which edges ReadFrom measures. XMB yields L1
    ''' and L2, XMD yields L2 and H, and XMC (or no marker) yields L1 and H.
    ''' </summary>
    Public Const XMC As String = XCT + ".MC"
    Public Const XMB As String = XCT + ".MB"
    Public Const XMD As String = XCT + ".MD"

    ''' <summary>
    ''' Starts as MB. ReadFrom switches it to MD or MC when those markers exist, and MC wins when
    ''' both are present.
    ''' </summary>
    Public LoaiMatCat As MBMDMC = MBMDMC.MB

    ''' <summary>
    ''' Writes 28 values in a fixed order. ReadFrom reads them back by position starting at index 1,
    ''' because an xdata buffer begins with its application name. Any change to this list must be
    ''' mirrored there. The fourth value is LoaiKhoi as text, which is read back into Block.
    ''' </summary>
    Sub SaveTo(db As sx.DBObject)
        Xdatas.AddXdata(db, XName, New Object() {CauKien, Volumn, Name, LoaiKhoi.ToString, SH, DK, SL1, SLA, DAI,
                   L1, L2, L3, H, H1, H2, H3, B1, B2, B3, D, S, M, V, V1, V2, V3, V4, VanKhuon})
    End Sub

    ''' <summary>
    ''' Rebuilds an element from the xdata on d. If Update is set and d is a curve of a shape in
    ''' SupportSteelDrawing, it re-measures from the vertices, recomputes Volumn and VanKhuon, and
    ''' with autosave writes them back. xcv is used only by the raised-block shape, as that block's
    ''' outline. Without XName xdata, or with fewer than 28 entries, it returns a default instance
    ''' with LoaiKhoi KhongXacDinh and no Curve.
    ''' </summary>
    Public Shared Function ReadFrom(d As sx.DBObject, Optional xcv As Curve = Nothing, Optional Update As Boolean = True, Optional autosave As Boolean = True) As Khoi3d
        Dim b = d.GetXDataForApplication(XName)
        If b IsNot Nothing Then
            Dim arr = b.AsArray
            ' V4 at index 27 is the last required value, so 28 entries is the minimum. VanKhuon at
            ' index 28 is optional.
            If arr.Length < 28 Then Return New Khoi3d
            ' Volumn receives text here and depends on implicit string-to-Double conversion, as do
            ' the untyped assignments that follow.
            Dim kd As New Khoi3d With {.CauKien = arr(1).Value.ToString, .Volumn = arr(2).Value.ToString, .Name = arr(3).Value.ToString}
            With kd
                .Block = arr(4).Value.ToString
                .SH = arr(5).Value.ToString
                .DK = arr(6).Value.ToString
                .SL1 = arr(7).Value
                .SLA = arr(8).Value
                .DAI = arr(9).Value.ToString
                .L1 = arr(10).Value
                .L2 = arr(11).Value
                .L3 = arr(12).Value
                .H = arr(13).Value
                .H1 = arr(14).Value
                .H2 = arr(15).Value
                .H3 = arr(16).Value
                .B1 = arr(17).Value
                .B2 = arr(18).Value
                .B3 = arr(19).Value
                .D = arr(20).Value
                .S = arr(21).Value
                .M = arr(22).Value
                .V = arr(23).Value
                .V1 = arr(24).Value
                .V2 = arr(25).Value
                .V3 = arr(26).Value
                .V4 = arr(27).Value
            End With
            ' Read only when present; otherwise VanKhuon stays 0 unless re-measuring sets it.
            If arr.Length > 28 Then kd.VanKhuon = arr(28).Value.ToString
            Dim b_xmc = d.GetXDataForApplication(XMC)
            Dim b_xmb = d.GetXDataForApplication(XMB)
            Dim b_xmd = d.GetXDataForApplication(XMD)
            ' The marker buffers are kept because the shape branches below test them again to pick
            ' which edges to measure.
            If b_xmd.IsNN Then kd.LoaiMatCat = MBMDMC.MD
            If b_xmc.IsNN Then kd.LoaiMatCat = MBMDMC.MC
            ' Joins the item Tao_Thep.Xdatas.Nth returns at position 2 for the XMB, XMD and XMC
            ' markers, in that order.
            kd.GhiChu = Tao_Thep.Xdatas.Nth(d, 2, XMB) & Tao_Thep.Xdatas.Nth(d, 2, XMD) & Tao_Thep.Xdatas.Nth(d, 2, XMC)
            ' Parses the stored shape text, with KhongXacDinh passed as the fallback value.
            kd.LoaiKhoi = kd.Block.ToEnum(Khoi3dType.KhongXacDinh)

            Dim xcu As sx.Curve
            ' If d is not a curve, xcu and Curve stay Nothing and no re-measuring happens.
            xcu = TryCast(d, sx.Curve)
            kd.Curve = xcu
            ' If Update is False, the stored values are returned unchanged.
            If Update AndAlso xcu IsNot Nothing AndAlso SupportSteelDrawing.Contains(kd.LoaiKhoi) Then
                ' The branches treat pkc(0)–pkc(1) as the first drawn edge and pkc(0)–pkc(Count -
                ' 2) as the edge closing the outline. This matches the vertex order of DrawCurve
                ' and DrawMBMC.
                Dim pkc = Coords.Coordinates1(xcu)
                If kd.LoaiKhoi = Khoi3dType.HinhHopChuNhat Then
                    ' Markers are tested in the order XMB, then XMD, then anything else, so a
                    ' curve with no marker is measured like an XMC curve.
                    If b_xmb.IsNN Then
                        ' With more than three vertices the edge lengths come from the corners;
                        ' otherwise the curve's Height and Width are used instead.
                        If pkc.Count > 3 Then
                            kd.L2 = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                            kd.L1 = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                        Else
                            kd.L1 = xcu.Height.RoundTo(1)
                            kd.L2 = xcu.Width.RoundTo(1)
                        End If
                    ElseIf b_xmd.IsNN Then
                        If pkc.Count > 3 Then
                            kd.L2 = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                            kd.H = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                        Else
                            kd.H = xcu.Height.RoundTo(1)
                            kd.L2 = xcu.Width.RoundTo(1)
                        End If
                    Else 'xmc
                        If pkc.Count > 3 Then
                            kd.L1 = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                            kd.H = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                        Else
                            kd.H = xcu.Height.RoundTo(1)
                            kd.L1 = xcu.Width.RoundTo(1)
                        End If
                    End If

                    ' Example: L1 = 1000, L2 = 500, H = 300 gives Volumn 150,000,000 and VanKhuon
                    ' 2 × 1500 × 300 = 900,000, which is the four sides without top or bottom.
                    kd.Volumn = kd.L1 * kd.L2 * kd.H
                    kd.VanKhuon = 2 * (kd.L1 + kd.L2) * kd.H
                ElseIf kd.LoaiKhoi = Khoi3dType.HinhTruTron Then

                    ' With the XMB marker only D is measured, from the curve's height; H keeps its
                    ' stored value.
                    If b_xmb.IsNN Then
                        kd.D = xcu.Height.RoundTo(1)
                    Else
                        If pkc.Count > 3 Then
                            kd.D = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                            kd.H = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                        Else
                            kd.H = xcu.Height.RoundTo(1)
                            kd.D = xcu.Width.RoundTo(1)
                        End If
                    End If
                    ' Example: D = 400, H = 1000 gives Volumn 200² × π × 1000 ≈ 125,663,706 and
                    ' VanKhuon π × 1000 × 400 ≈ 1,256,637, which is the curved side only.
                    kd.Volumn = (kd.D * 0.5) ^ 2 * Math.PI * kd.H
                    kd.VanKhuon = Math.PI * kd.H * kd.D


                ElseIf kd.LoaiKhoi = Khoi3dType.Hinh5Canh Then
                    If b_xmb.IsNN Then
                        ' V2 reads pkc(3)–pkc(4), so at least five vertices are needed. With
                        ' fewer, V1 and V2 keep their stored values.
                        If pkc.Count < 5 Then
                            kd.L1 = xcu.Height.RoundTo(1)
                            kd.L2 = xcu.Width.RoundTo(1)
                        Else
                            kd.L2 = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                            kd.L1 = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                            ' In DrawCurve's outline, edge pkc(1)–pkc(2) has length L1 - V1 and
                            ' pkc(3)–pkc(4) has length L2 - V2, so subtracting from L1 and L2
                            ' recovers the cut sizes.
                            kd.V1 = kd.L1 - pkc(1).DistanceTo(pkc(2)).RoundTo(1)
                            kd.V2 = kd.L2 - pkc(3).DistanceTo(pkc(4)).RoundTo(1)
                        End If

                    ElseIf b_xmd.IsNN Then
                        If pkc.Count > 3 Then
                            kd.L2 = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                            kd.H = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                        Else
                            kd.H = xcu.Height.RoundTo(1)
                            kd.L2 = xcu.Width.RoundTo(1)
                        End If
                    Else
                        If pkc.Count > 3 Then
                            kd.L1 = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                            kd.H = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                        Else
                            kd.H = xcu.Height.RoundTo(1)
                            kd.L1 = xcu.Width.RoundTo(1)
                        End If
                    End If

                    ' Rectangle minus the cut triangle. Example: L1 = 1000, L2 = 800, V1 = 200, V2
                    ' = 150 gives area 800,000 − 15,000 = 785,000. The perimeter is 800 + 1000 +
                    ' 650 + 800 + 250 = 3500, where 250 is the hypotenuse, and VanKhuon is 3500 ×
                    ' H.
                    kd.Volumn = (kd.L1 * kd.L2 - 0.5 * kd.V1 * kd.V2) * kd.H
                    kd.VanKhuon = (kd.L1 - kd.V1 + kd.L1 + kd.L2 - kd.V2 + kd.L2 + Math.Sqrt(kd.V1 * kd.V1 + kd.V2 * kd.V2)) * kd.H
                ElseIf kd.LoaiKhoi = Khoi3dType.Hinh6Canh Then

                    If b_xmb.IsNN Then
                        If pkc.Count < 5 Then
                            kd.L1 = xcu.Height.RoundTo(1)
                            kd.L2 = xcu.Width.RoundTo(1)
                        Else

                            ' The lines serve only as distance references and are disposed
                            ' afterwards. In DrawCurve's hexagon, pkc(3) is at height L1 above Ln1
                            ' and lies V2 from Ln2. pkc(4) lies V3 from the left edge Ln3.
                            Using Ln1 As New Line(pkc(0), pkc(1))
                                Using Ln2 As New Line(pkc(1), pkc(2))
                                    Using Ln3 As New Line(pkc(0), pkc(pkc.Count - 2))
                                        kd.L2 = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                                        kd.L1 = Curves.MinDist(pkc(3), Ln1, False).RoundTo(1)
                                        kd.V1 = kd.L1 - pkc(1).DistanceTo(pkc(2)).RoundTo(1)
                                        kd.V2 = Curves.MinDist(pkc(3), Ln2, True).RoundTo(1)
                                        kd.V3 = Curves.MinDist(pkc(4), Ln3, True).RoundTo(1)
                                        ' The left edge pkc(0)–pkc(Count - 2) has length L1 - V4.
                                        kd.V4 = kd.L1 - pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                                    End Using
                                End Using
                            End Using
                        End If

                    ElseIf b_xmd.IsNN Then
                        If pkc.Count > 3 Then
                            kd.L2 = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                            kd.H = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                        Else
                            kd.H = xcu.Height.RoundTo(1)
                            kd.L2 = xcu.Width.RoundTo(1)
                        End If
                    Else
                        If pkc.Count > 3 Then
                            kd.L1 = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                            kd.H = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                        Else
                            kd.H = xcu.Height.RoundTo(1)
                            kd.L1 = xcu.Width.RoundTo(1)
                        End If
                    End If

                    ' Two corner triangles are removed, and VanKhuon replaces the cut leg lengths
                    ' with both hypotenuses. Example: L1 = 1000, L2 = 800, V1 = 300, V2 = 400, V3
                    ' = V4 = 0 gives perimeter 3600 − 700 + 500 = 3400.
                    kd.Volumn = (kd.L1 * kd.L2 - 0.5 * kd.V1 * kd.V2 - 0.5 * kd.V3 * kd.V4) * kd.H
                    kd.VanKhuon = (2 * (kd.L1 + kd.L2) - (kd.V1 + kd.V2 + kd.V3 + kd.V4) + Math.Sqrt(kd.V1 * kd.V1 + kd.V2 * kd.V2) + Math.Sqrt(kd.V3 * kd.V3 + kd.V4 * kd.V4)) * kd.H


                ElseIf kd.LoaiKhoi = Khoi3dType.HinhMong Then
                    If b_xmb.IsNN Then
                        ' DrawCurve's outline for this shape retraces edges to draw the inner
                        ' rectangle and its diagonals, so 15 or more vertices are needed. pkc(5),
                        ' pkc(6) and pkc(9) are inner corners. Ln1 is the bottom edge of length L1
                        ' + L2 + L3, and Ln2 is the left edge of length B1 + B2 + B3.
                        If pkc.Count >= 15 Then
                            Using Ln1 As New Line(pkc(0), pkc(1))
                                Using Ln2 As New Line(pkc(3), pkc(4))
                                    kd.L1 = Curves.MinDist(pkc(5), Ln2, True).RoundTo(1)
                                    kd.L2 = Coords.Dist2d(pkc(5), pkc(6)).RoundTo(1)
                                    ' L3 is the remainder of the full length, so it depends on L1
                                    ' and L2 being set just before.
                                    kd.L3 = (Ln1.Length.RoundTo(1) - kd.L1 - kd.L2).RoundTo(1)

                                    kd.B1 = Curves.MinDist(pkc(5), Ln1, True).RoundTo(1)
                                    kd.B2 = Curves.MinDist(pkc(9), Ln1, True).RoundTo(1) - kd.B1
                                    kd.B3 = (Ln2.Length.RoundTo(1) - kd.B1 - kd.B2).RoundTo(1)
                                End Using
                            End Using
                        End If
                    ElseIf b_xmd.IsNN Then
                        ' In DrawMBMC's outline, pkc(3) and pkc(4) are the top corners. Their
                        ' height above Ln1 gives H1 + H2, and their distances from the right edge
                        ' Ln2 give L3 and L3 + L2.
                        If pkc.Count >= 5 Then
                            Using Ln1 As New Line(pkc(0), pkc(1))
                                Using Ln2 As New Line(pkc(1), pkc(2))
                                    Dim l As Double = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                                    kd.H1 = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                                    kd.H2 = (Ln1.GetClosestPointTo(pkc(3), True).DistanceTo(pkc(3)) - kd.H1).RoundTo(1)
                                    kd.L3 = (Ln2.GetClosestPointTo(pkc(3), True).DistanceTo(pkc(3))).RoundTo(1)
                                    kd.L2 = (Ln2.GetClosestPointTo(pkc(4), True).DistanceTo(pkc(4)) - kd.L3).RoundTo(1)
                                    kd.L1 = (l - kd.L3 - kd.L2).RoundTo(1)
                                End Using
                            End Using
                        End If
                    Else
                        ' Same measurement for the B set, matching DrawMBMC's outline when isMD is
                        ' False.
                        If pkc.Count >= 5 Then
                            Using _Ln1 As New Line(pkc(0), pkc(1))
                                Using _Ln2 As New Line(pkc(1), pkc(2))
                                    Dim l As Double = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                                    kd.H1 = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                                    kd.H2 = (_Ln1.GetClosestPointTo(pkc(3), True).DistanceTo(pkc(3)) - kd.H1).RoundTo(1)
                                    kd.B1 = (_Ln2.GetClosestPointTo(pkc(3), True).DistanceTo(pkc(3))).RoundTo(1)
                                    kd.B2 = (_Ln2.GetClosestPointTo(pkc(4), True).DistanceTo(pkc(4)) - kd.B1).RoundTo(1)
                                    kd.B3 = (l - kd.B1 - kd.B2).RoundTo(1)
                                End Using
                            End Using
                        End If
                    End If
                    ' Volume is the slab La × Da × H1 plus a frustum rising to Lb × Db. The
                    ' frustum uses Hb / 6 × (bottom + 4 × middle + top), where 4 × middle equals
                    ' (La + Lb)(Da + Db). Example: L and B of 500/1000/500, H1 = 300, H2 = 200
                    ' give 1,200,000,000 + 200 / 6 × 14,000,000 ≈ 1,666,666,667.
                    Dim La As Double = kd.L1 + kd.L2 + kd.L3
                    Dim Da As Double = kd.B1 + kd.B2 + kd.B3
                    Dim Lb As Double = kd.L2
                    Dim Db As Double = kd.B2
                    Dim Hb As Double = kd.H2
                    kd.Volumn = Hb / 6 * (La * Da + (La + Lb) * (Da + Db) + Lb * Db) + La * Da * kd.H1
                    ' Only the slab's four sides count; the sloped faces are left out. In the
                    ' example this gives 2 × 4000 × 300 = 2,400,000.
                    kd.VanKhuon = 2 * (La + Da) * kd.H1
                ElseIf kd.LoaiKhoi = Khoi3dType.HinhMongDon Then
                    If b_xmb.IsNN Then
                        ' First pass as for the plain stepped shape. Because DrawCurve puts pkc(5)
                        ' at (L1 - V1, B1 - V3), these values still include the ledges: L1 holds
                        ' L1 - V1, L2 holds L2 + V1 + V2, L3 holds L3 - V2, and likewise for B.
                        If pkc.Count >= 15 Then
                            Using Ln1 As New Line(pkc(0), pkc(1))
                                Using Ln2 As New Line(pkc(3), pkc(4))
                                    kd.L1 = Curves.MinDist(pkc(5), Ln2, True).RoundTo(1)
                                    kd.L2 = Coords.Dist2d(pkc(5), pkc(6)).RoundTo(1)
                                    kd.L3 = (Ln1.Length.RoundTo(1) - kd.L1 - kd.L2).RoundTo(1)

                                    kd.B1 = Curves.MinDist(pkc(5), Ln1, True).RoundTo(1)
                                    kd.B2 = Curves.MinDist(pkc(9), Ln1, True).RoundTo(1) - kd.B1
                                    kd.B3 = (Ln2.Length.RoundTo(1) - kd.B1 - kd.B2).RoundTo(1)
                                    ' xcv is the block footprint, drawn by DrawCurve as plBlock
                                    ' with corners (L1, B1), (L1 + L2, B1), (L1 + L2, B1 + B2),
                                    ' (L1, B1 + B2). Its true distances to the outer edges replace
                                    ' the first-pass values, and the differences become V1 to V4.
                                    ' Without xcv, the offsets keep their stored values.
                                    If xcv.IsNN Then
                                        Dim pkcv = Tao_Thep.Coords.Coordinates1(xcv)
                                        If pkcv.Count > 3 Then
                                            kd.L2 = pkcv(0).DistanceTo(pkcv(1)).RoundTo(1)
                                            kd.B2 = pkcv(1).DistanceTo(pkcv(2)).RoundTo(1)

                                            Dim l0 As Double = Curves.MinDist(pkcv(0), Ln2, True).RoundTo(1)
                                            ' Example: if the first pass gave L1 = 400 and the
                                            ' block starts 500 from the left edge, V1 becomes 100
                                            ' and L1 becomes 500.
                                            kd.V1 = (l0 - kd.L1).RoundTo(1)
                                            kd.L1 = l0


                                            ' The distance from the block's right side to the
                                            ' right edge is the true L3; the first pass held L3 -
                                            ' V2.
                                            Dim l1Out As Double = (Ln1.Length - Curves.MinDist(pkcv(1), Ln2, True)).RoundTo(1)
                                            kd.V2 = (l1Out - kd.L3).RoundTo(1)
                                            kd.L3 = (Ln1.Length - kd.L1 - kd.L2).RoundTo(1)

                                            Dim mdout As Double = Curves.MinDist(pkcv(0), Ln1, True).RoundTo(1)
                                            kd.V3 = (mdout - kd.B1).RoundTo(1)
                                            kd.B1 = mdout.RoundTo(1)

                                            ' pkcv(Count - 2) is the block corner at height B1 +
                                            ' B2, so this gives the true B3; the first pass held
                                            ' B3 - V4.
                                            Dim mdout1 As Double = Ln2.Length - Curves.MinDist(pkcv(pkcv.Count - 2), Ln1, True).RoundTo(1)
                                            kd.V4 = (mdout1 - kd.B3).RoundTo(1)
                                            kd.B3 = (Ln2.Length - kd.B1 - kd.B2).RoundTo(1)


                                        End If
                                    End If
                                End Using
                            End Using
                        End If
                    ElseIf b_xmd.IsNN Then
                        ' pkc(7) and pkc(8) are read, so more than nine vertices are needed. In
                        ' DrawMBMC's outline, pkc(3)–pkc(4) and pkc(7)–pkc(8) are the ledges V2
                        ' and V1 at height H1 + H2. pkc(5) and pkc(6) are the raised block's top
                        ' corners.
                        If pkc.Count > 9 Then
                            Using Ln1 As New Line(pkc(0), pkc(1))
                                Using Ln2 As New Line(pkc(1), pkc(2))
                                    Dim l As Double = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                                    kd.H1 = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                                    kd.H2 = (Ln1.GetClosestPointTo(pkc(3), False).DistanceTo(pkc(3)) - kd.H1).RoundTo(1)
                                    kd.H3 = (Ln1.GetClosestPointTo(pkc(5), False).DistanceTo(pkc(5)) - kd.H1 - kd.H2).RoundTo(1)

                                    kd.L3 = (Ln2.GetClosestPointTo(pkc(4), True).DistanceTo(pkc(4))).RoundTo(1)
                                    kd.L2 = (Ln2.GetClosestPointTo(pkc(6), True).DistanceTo(pkc(6)) - kd.L3).RoundTo(1)
                                    kd.L1 = (l - kd.L3 - kd.L2).RoundTo(1)
                                    kd.V1 = pkc(7).DistanceTo(pkc(8))
                                    kd.V2 = pkc(3).DistanceTo(pkc(4))
                                End Using
                            End Using
                        End If
                    Else
                        ' Same as above for the B set; with isMD False, DrawMBMC puts ledge V3 at
                        ' pkc(3)–pkc(4) and V4 at pkc(7)–pkc(8).
                        If pkc.Count > 9 Then
                            Using _Ln1 As New Line(pkc(0), pkc(1))
                                Using _Ln2 As New Line(pkc(1), pkc(2))
                                    Dim l As Double = pkc(0).DistanceTo(pkc(1)).RoundTo(1)
                                    kd.H1 = pkc(0).DistanceTo(pkc(pkc.Count - 2)).RoundTo(1)
                                    kd.H2 = (_Ln1.GetClosestPointTo(pkc(3), False).DistanceTo(pkc(3)) - kd.H1).RoundTo(1)
                                    kd.H3 = (_Ln1.GetClosestPointTo(pkc(5), False).DistanceTo(pkc(5)) - kd.H1 - kd.H2).RoundTo(1)

                                    kd.B1 = (_Ln2.GetClosestPointTo(pkc(4), True).DistanceTo(pkc(4))).RoundTo(1)
                                    kd.B2 = (_Ln2.GetClosestPointTo(pkc(6), True).DistanceTo(pkc(6)) - kd.B1).RoundTo(1)
                                    kd.B3 = (l - kd.B1 - kd.B2).RoundTo(1)
                                    kd.V4 = pkc(7).DistanceTo(pkc(8))
                                    kd.V3 = pkc(3).DistanceTo(pkc(4))
                                End Using
                            End Using
                        End If
                    End If

                    ' The ledges widen the frustum's top, so Lb = L2 + V1 + V2 and Db = B2 + V3 +
                    ' V4. The raised block L2 × B2 × H3 is then added on top.
                    Dim La As Double = kd.L1 + kd.L2 + kd.L3
                    Dim Da As Double = kd.B1 + kd.B2 + kd.B3
                    Dim Lb As Double = kd.L2 + kd.V1 + kd.V2
                    Dim Db As Double = kd.B2 + kd.V3 + kd.V4
                    Dim Hb As Double = kd.H2
                    kd.Volumn = Hb / 6 * (La * Da + (La + Lb) * (Da + Db) + Lb * Db) + La * Da * kd.H1 + kd.L2 * kd.B2 * kd.H3
                    ' Only the slab's sides and the block's sides count. Example: La = Da = 2000,
                    ' H1 = 300, L2 = B2 = 400, H3 = 500 gives 2,400,000 + 800,000 = 3,200,000.
                    kd.VanKhuon = 2 * (La + Da) * kd.H1 + 2 * (kd.L2 + kd.B2) * kd.H3
                ElseIf kd.LoaiKhoi = Khoi3dType.KhongXacDinh Then
                    ' Nothing is measured here. The stored S serves as VanKhuon and, multiplied by
                    ' D, as Volumn.
                    kd.Volumn = kd.S * kd.D
                    kd.VanKhuon = kd.S
                End If

                ' Writing back happens only after a re-measure, so values read with Update False
                ' are never saved.
                If autosave Then

                    ' Locks the active document, reopens the object by ObjectId for write in a new
                    ' transaction, and commits after SaveTo. The flag values passed mean erased
                    ' objects may be opened and locked layers are not forced.
                    Using doclock = Curs.Document.LockDocument  'vi du ve lock tai lenh 
                        Using tr As Transaction = Curs.Start(Nothing)
                            Dim d2 As DBObject = tr.GetObject(xcu.ObjectId, OpenMode.ForWrite, True, False)
                            kd.SaveTo(d2)
                            tr.Commit()
                        End Using
                    End Using
                End If
            End If
            ' Returned whether or not re-measuring ran.
            Return kd
        End If
        Return New Khoi3d
    End Function
#End Region
    ''' <summary>
    ''' Builds a closed profile at the origin. With isMD True, the horizontal axis is L2 for the box
    ''' and prisms or L1 + L2 + L3 for the stepped shapes. Otherwise it is L1 or the B sum. The
    ''' vertex order is what ReadFrom's XMD and XMC branches index. KhongXacDinh yields Nothing.
    ''' </summary>
    Function DrawMBMC(Optional isMD As Boolean = True) As Entity
        Dim pl As Polyline = Nothing
        If isMD Then
            If LoaiKhoi = Khoi3dType.HinhHopChuNhat Then
                pl = Curves.FromVertexs({Point3d.Origin,
                    Coords.Move(Point3d.Origin, L2, 0, 0),
                    Coords.Move(Point3d.Origin, L2, H, 0),
                    Coords.Move(Point3d.Origin, 0, H, 0)})
            ElseIf LoaiKhoi = Khoi3dType.HinhTruTron Then
                pl = Curves.FromVertexs({Point3d.Origin,
                    Coords.Move(Point3d.Origin, D, 0, 0),
                    Coords.Move(Point3d.Origin, D, H, 0),
                    Coords.Move(Point3d.Origin, 0, H, 0)})
            ElseIf LoaiKhoi = Khoi3dType.Hinh5Canh OrElse LoaiKhoi = Khoi3dType.Hinh6Canh Then
                pl = Curves.FromVertexs({Point3d.Origin,
                    Coords.Move(Point3d.Origin, L2, 0, 0),
                    Coords.Move(Point3d.Origin, L2, H, 0),
                    Coords.Move(Point3d.Origin, 0, H, 0)})
            ElseIf LoaiKhoi = Khoi3dType.HinhMong Then
                ' Six vertices: the slab up to H1, then sloped sides meeting a top of width L2 at
                ' H1 + H2.
                pl = Curves.FromVertexs({Point3d.Origin,
                    Coords.Move(Point3d.Origin, L1 + L2 + L3, 0, 0),
                    Coords.Move(Point3d.Origin, L1 + L2 + L3, H1, 0),
                    Coords.Move(Point3d.Origin, L1 + L2, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, L1, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, 0, H1, 0)})
            ElseIf LoaiKhoi = Khoi3dType.HinhMongDon Then
                ' Ten vertices: ledges of width V2 and V1 at H1 + H2 on either side of the raised
                ' block, which rises H3 between x = L1 and L1 + L2.
                pl = Curves.FromVertexs({Point3d.Origin,
                    Coords.Move(Point3d.Origin, L1 + L2 + L3, 0, 0),
                    Coords.Move(Point3d.Origin, L1 + L2 + L3, H1, 0),
                    Coords.Move(Point3d.Origin, L1 + L2 + V2, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, L1 + L2, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, L1 + L2, H1 + H2 + H3, 0),
                    Coords.Move(Point3d.Origin, L1, H1 + H2 + H3, 0),
                    Coords.Move(Point3d.Origin, L1, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, L1 - V1, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, 0, H1, 0)})

            End If
        Else
            If LoaiKhoi = Khoi3dType.HinhHopChuNhat Then
                pl = Curves.FromVertexs({Point3d.Origin,
                    Coords.Move(Point3d.Origin, L1, 0, 0),
                    Coords.Move(Point3d.Origin, L1, H, 0),
                    Coords.Move(Point3d.Origin, 0, H, 0)})
            ElseIf LoaiKhoi = Khoi3dType.HinhTruTron Then
                pl = Curves.FromVertexs({Point3d.Origin,
                    Coords.Move(Point3d.Origin, D, 0, 0),
                    Coords.Move(Point3d.Origin, D, H, 0),
                    Coords.Move(Point3d.Origin, 0, H, 0)})
            ElseIf LoaiKhoi = Khoi3dType.Hinh5Canh OrElse LoaiKhoi = Khoi3dType.Hinh6Canh Then
                pl = Curves.FromVertexs({Point3d.Origin,
                 Coords.Move(Point3d.Origin, L1, 0, 0),
                 Coords.Move(Point3d.Origin, L1, H, 0),
                 Coords.Move(Point3d.Origin, 0, H, 0)})
            ElseIf LoaiKhoi = Khoi3dType.HinhMong Then
                pl = Curves.FromVertexs({Point3d.Origin,
                    Coords.Move(Point3d.Origin, B3 + B2 + B1, 0, 0),
                    Coords.Move(Point3d.Origin, B3 + B2 + B1, H1, 0),
                    Coords.Move(Point3d.Origin, B3 + B2, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, B3, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, 0, H1, 0)})
            ElseIf LoaiKhoi = Khoi3dType.HinhMongDon Then
                ' Mirrors the profile with B3 on the left, so ledge V3 sits on the right and V4 on
                ' the left.
                pl = Curves.FromVertexs({Point3d.Origin,
                    Coords.Move(Point3d.Origin, B3 + B2 + B1, 0, 0),
                    Coords.Move(Point3d.Origin, B3 + B2 + B1, H1, 0),
                    Coords.Move(Point3d.Origin, B3 + B2 + V3, H1 + H2, 0), 'left
                    Coords.Move(Point3d.Origin, B3 + B2, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, B3 + B2, H1 + H2 + H3, 0),
                    Coords.Move(Point3d.Origin, B3, H1 + H2 + H3, 0),
                    Coords.Move(Point3d.Origin, B3, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, B3 - V4, H1 + H2, 0),
                    Coords.Move(Point3d.Origin, 0, H1, 0)})
            End If
        End If


        If pl.IsNN Then
            pl.Closed = True
            ' Color index 256 is ByLayer, so the outline takes the color of layer LA_BT.
            pl.ColorIndex = 256
            pl.SetLayer(mdl_setup_sxcad.LA_BT)
        End If
        Return pl
    End Function
    ''' <summary>
    ''' Builds plan outlines at the origin: one polyline per shape, and an empty list for
    ''' KhongXacDinh. The raised-block shape also gets a second, marked polyline for the block
    ''' footprint.
    ''' </summary>
    Function DrawCurve() As List(Of Curve)
        Dim ls As New List(Of Curve)
        Dim pl As Polyline = Nothing, plBlock As Polyline = Nothing
        If LoaiKhoi = Khoi3dType.HinhHopChuNhat Then
            pl = Curves.FromVertexs({Point3d.Origin,
                Coords.Move(Point3d.Origin, L2, 0, 0),
                Coords.Move(Point3d.Origin, L2, L1, 0),
                Coords.Move(Point3d.Origin, 0, L1, 0)})
        ElseIf LoaiKhoi = Khoi3dType.HinhTruTron Then
            pl = (Curves.FromVertexs({Point3d.Origin,
                Coords.Move(Point3d.Origin, D, 0, 0)}))
            ' Bulge -1 on both segments gives two clockwise half circles, so once closed the
            ' polyline is a circle of diameter D passing through the origin.
            pl.SetBulgeAt(0, -1)
            pl.SetBulgeAt(1, -1)

        ElseIf LoaiKhoi = Khoi3dType.Hinh5Canh Then
            pl = Curves.FromVertexs({Point3d.Origin,
                Coords.Move(Point3d.Origin, L2, 0, 0),
                Coords.Move(Point3d.Origin, L2, L1 - V1, 0),
                Coords.Move(Point3d.Origin, L2 - V2, L1, 0),
                Coords.Move(Point3d.Origin, 0, L1, 0)})
        ElseIf LoaiKhoi = Khoi3dType.Hinh6Canh Then
            ' Corners are cut at the top right by V1 × V2 and at the top left by V3 × V4.
            pl = Curves.FromVertexs({Point3d.Origin,
                Coords.Move(Point3d.Origin, L2, 0, 0),
                    Coords.Move(Point3d.Origin, L2, L1 - V1, 0),
                    Coords.Move(Point3d.Origin, L2 - V2, L1, 0),
                    Coords.Move(Point3d.Origin, V3, L1, 0),
                Coords.Move(Point3d.Origin, 0, L1 - V4, 0)})

        ElseIf LoaiKhoi = Khoi3dType.HinhMong Then

            ' A single polyline traces the outer rectangle back to the origin, then the top
            ' rectangle with diagonals to each outer corner, retracing segments. ReadFrom relies
            ' on pkc(5), pkc(6) and pkc(9) being inner corners.
            pl = Curves.FromVertexs({Point3d.Origin,
                Coords.Move(Point3d.Origin, L1 + L2 + L3, 0, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + L3, B1 + B2 + B3, 0),
                Coords.Move(Point3d.Origin, 0, B1 + B2 + B3, 0),
                Point3d.Origin,
                Coords.Move(Point3d.Origin, L1, B1, 0),
                Coords.Move(Point3d.Origin, L1 + L2, B1, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + L3, 0, 0),
                Coords.Move(Point3d.Origin, L1 + L2, B1, 0),
                Coords.Move(Point3d.Origin, L1 + L2, B1 + B2, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + L3, B1 + B2 + B3, 0),
                Coords.Move(Point3d.Origin, L1 + L2, B1 + B2, 0),
                Coords.Move(Point3d.Origin, L1, B1 + B2, 0),
                Coords.Move(Point3d.Origin, 0, B1 + B2 + B3, 0),
                Coords.Move(Point3d.Origin, L1, B1 + B2, 0),
                Coords.Move(Point3d.Origin, L1, B1, 0)
                                   })
        ElseIf LoaiKhoi = Khoi3dType.HinhMongDon Then

            ' Same path, but the inner rectangle is the frustum top widened by the ledges, from
            ' (L1 - V1, B1 - V3) to (L1 + L2 + V2, B1 + B2 + V4).
            pl = Curves.FromVertexs({Point3d.Origin,
                Coords.Move(Point3d.Origin, L1 + L2 + L3, 0, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + L3, B1 + B2 + B3, 0),
                Coords.Move(Point3d.Origin, 0, B1 + B2 + B3, 0),
                Point3d.Origin,
                Coords.Move(Point3d.Origin, L1 - V1, B1 - V3, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + V2, B1 - V3, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + L3, 0, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + V2, B1 - V3, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + V2, B1 + B2 + V4, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + L3, B1 + B2 + B3, 0),
                Coords.Move(Point3d.Origin, L1 + L2 + V2, B1 + B2 + V4, 0),
                Coords.Move(Point3d.Origin, L1 - V1, B1 + B2 + V4, 0),
                Coords.Move(Point3d.Origin, 0, B1 + B2 + B3, 0),
                Coords.Move(Point3d.Origin, L1 - V1, B1 + B2 + V4, 0),
                Coords.Move(Point3d.Origin, L1 - V1, B1 - V3, 0)
                                   })
            ' The raised block's footprint, tagged with XCT xdata. Its corner order is what
            ' ReadFrom reads from xcv.
            plBlock = Curves.FromVertexs({
                Coords.Move(Point3d.Origin, L1, B1, 0),
                Coords.Move(Point3d.Origin, L1 + L2, B1, 0),
                Coords.Move(Point3d.Origin, L1 + L2, B1 + B2, 0),
                Coords.Move(Point3d.Origin, L1, B1 + B2, 0)
                                   })
            Xdatas.AddXdata(plBlock, XCT, New Object() {XCT})

        End If


        If pl.IsNN Then
            pl.Closed = True
            pl.ColorIndex = 256
            pl.SetLayer(mdl_setup_sxcad.LA_BT)
            Call ls.Add(pl)
        End If
        If plBlock.IsNN Then
            plBlock.Closed = True
            plBlock.ColorIndex = 256
            plBlock.SetLayer(mdl_setup_sxcad.LA_BT)
            Call ls.Add(plBlock)
        End If

        Return ls
    End Function

    ''' <summary>
    ''' True only when both share the same supported shape other than KhongXacDinh and every
    ''' dimension in that shape's BlockTH list matches, with 0.1 passed to the Eq extension.
    ''' Identity fields, Volumn and VanKhuon are not compared.
    ''' </summary>
    Friend Function Eq(st As Khoi3d) As Boolean
        If st.LoaiKhoi = Khoi3dType.KhongXacDinh OrElse Not SupportSteelDrawing.Contains(st.LoaiKhoi) OrElse st.LoaiKhoi <> LoaiKhoi Then Return False
        Select Case LoaiKhoi
            Case Khoi3dType.HinhHopChuNhat
                Return (L1.Eq(st.L1, 0.1) AndAlso
                    L2.Eq(st.L2, 0.1) AndAlso
                    H.Eq(st.H, 0.1))
            Case Khoi3dType.HinhTruTron
                Return (D.Eq(st.D, 0.1) AndAlso
                        H.Eq(st.H, 0.1))
            Case Khoi3dType.Hinh5Canh
                Return (L1.Eq(st.L1, 0.1) AndAlso
                    L2.Eq(st.L2, 0.1) AndAlso
                    H.Eq(st.H, 0.1) AndAlso
                    V1.Eq(st.V1, 0.1) AndAlso
                    V2.Eq(st.V2, 0.1))
            Case Khoi3dType.Hinh6Canh
                Return (L1.Eq(st.L1, 0.1) AndAlso
                    L2.Eq(st.L2, 0.1) AndAlso
                    H.Eq(st.H, 0.1) AndAlso
                    V1.Eq(st.V1, 0.1) AndAlso
                    V2.Eq(st.V2, 0.1) AndAlso
                    V3.Eq(st.V3, 0.1) AndAlso
                    V4.Eq(st.V4, 0.1))
            Case Khoi3dType.HinhMong
                Return (B1.Eq(st.B1, 0.1) AndAlso
                    B2.Eq(st.B2, 0.1) AndAlso
                    B3.Eq(st.B3, 0.1) AndAlso
                    L1.Eq(st.L1, 0.1) AndAlso
                    L2.Eq(st.L2, 0.1) AndAlso
                    L3.Eq(st.L3, 0.1) AndAlso
                    H1.Eq(st.H1, 0.1) AndAlso
                    H2.Eq(st.H2, 0.1))
            Case Khoi3dType.HinhMongDon
                Return (B1.Eq(st.B1, 0.1) AndAlso
                B2.Eq(st.B2, 0.1) AndAlso
                B3.Eq(st.B3, 0.1) AndAlso
                L1.Eq(st.L1, 0.1) AndAlso
                L2.Eq(st.L2, 0.1) AndAlso
                L3.Eq(st.L3, 0.1) AndAlso
                H1.Eq(st.H1, 0.1) AndAlso
                H2.Eq(st.H2, 0.1) AndAlso
                H3.Eq(st.H3, 0.1) AndAlso
                V1.Eq(st.V1, 0.1) AndAlso
                V2.Eq(st.V2, 0.1) AndAlso
                V3.Eq(st.V3, 0.1) AndAlso
                V4.Eq(st.V4, 0.1))
        End Select
        ' Reached only for a shape with no case above.
        Return False
    End Function

    ''' <summary>
    ''' Returns three centred texts stacked under the middle of Curve's bounds: CauKien with SLA /
    ''' SL1, VanKhuon in square metres, and Volumn in cubic metres.
    ''' </summary>
    Friend Function GetMarkup() As List(Of Entity)
        ' Only AutoCAD runtime exceptions are caught; the function then falls through and returns
        ' Nothing.
        Try
            ' Text height is 5% of VIEWSIZE capped at 50, so 600 gives 30 and 2000 gives 50. An
            ' unparsable value gives 0 through the fallback argument.
            Dim textsize = Math.Min(50, 0.05 * Tao_Thep.Maths.CDouble(Sysvar.GetString("VIEWsize"), 0))
            Dim lsm As New List(Of Entity)
            Dim td = New Autodesk.AutoCAD.DatabaseServices.DBText() With
        {
            .Height = textsize,
            .TextString = CauKien & "(SL:" & SLA / SL1 & ")"
        }
            td.SetTextStyle("STEXT")
            td.SetLayer(mdl_setup_sxcad.LA_TEXT)
            td.VerticalMode = Autodesk.AutoCAD.DatabaseServices.TextVerticalMode.TextVerticalMid
            td.HorizontalMode = Autodesk.AutoCAD.DatabaseServices.TextHorizontalMode.TextCenter
            td.Position = Curve.Bounds.Value.MiddleCenter
            lsm.Add(td)
            ' Each clone keeps the style, layer, alignment and height, so only the text and
            ' position change.
            td = td.Clone
            ' Example: VanKhuon 900,000 prints "- S=0.90m2", and Volumn 150,000,000 prints "-
            ' V=0.15m3".
            td.TextString = "- S=" & (VanKhuon * 0.000001).ToString("0.00m2")
            ' Each line steps down 1.5 text heights from the centre.
            td.Position = Coords.Move(Curve.Bounds.Value.MiddleCenter, 0, -textsize * 1.5, 0)
            lsm.Add(td)
            td = td.Clone
            td.TextString = "- V=" & (Volumn * 0.000000001).ToString("0.00m3")
            td.Position = Coords.Move(Curve.Bounds.Value.MiddleCenter, 0, -textsize * 3, 0)
            lsm.Add(td)
            Return lsm

        Catch Ex As Autodesk.AutoCAD.Runtime.Exception
        End Try
    End Function
End Class
End Namespace

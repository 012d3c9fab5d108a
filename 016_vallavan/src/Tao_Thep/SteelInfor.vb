' Builds and holds the description of one reinforcing-bar mark in an AutoCAD drawing: its shape
' code, dimensions L1–L7, diameter, counts, cut length, total length and weight, all kept as
' strings. A SteelInfor is filled from one of three sources: a shape block's dynamic properties
' and DKT attribute, the attributes of a schedule block, or xdata that SaveTo wrote on a curve and
' ReadFrom reads back. ReadFrom may re-measure that curve, recompute lengths and write the new
' xdata back inside a locked document. Convert and Hieu_Chinh_Chieu_Dai derive DT and TL from DAI,
' SLA and DK, and DrawCurve, DrawMBMC and GetMarkup turn the values back into new entities that
' are not added to any database here.
Imports System.Drawing
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Point3d = Autodesk.AutoCAD.Geometry.Point3d
Imports vallavan.Shop_Thep_Dam, vallavan.Schedule, vallavan.Tables, vallavan.Shop_Thep_Dam.TenThep
Imports vallavan.sxBasic

Namespace Tao_Thep
Public Class SteelInfor
    ''' <summary>
    ''' Registered application names for xdata; XName carries the record that SaveTo writes and
    ''' ReadFrom parses, and ReadFrom checks for XMC, XMB and XMD data to choose how a curve is
    ''' re-measured.
    ''' </summary>
    Public Const XCT As String = "MIVELIA.MBD.TCT" : Public Const XMC As String = "MIVELIA.MBD.TCT.MC"
    Public Const XMB As String = "MIVELIA.MBD.TCT.MB" : Public Const XMD As String = "MIVELIA.MBD.TCT.MD"
    Public Const XName As String = "MIVELIA.VHH.TTH"
    ''' <summary>
    ''' The first constructor adds its source block here.
    ''' </summary>
    Public BRS As New List(Of BlockReference)
    Public LNS As New List(Of Line)
    Public Property RealName As String
    ''' <summary>
    ''' Filled only for the fourth shape, from the block's leg1 and leg2 properties.
    ''' </summary>
    Public LEG1 = Nothing, LEG2 = Nothing
    ''' <summary>
    ''' Tag lookups ignore case, so "sh" and "SH" address the same entry; the third constructor
    ''' keeps the first attribute found for each tag.
    ''' </summary>
    Public Attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Public AttributeIDs As New Dictionary(Of String, ObjectId)(StringComparer.OrdinalIgnoreCase)
    Public Entity As Entity
    Public BlockReference As BlockReference

    ''' <summary>
    ''' Derives a schedule row from a shape block: dynamic properties give the lengths, the DKT
    ''' attribute gives diameter and spacing, and the matched shape family picks the target block
    ''' code and which of L1–L5 and M are set.
    ''' </summary>
    Sub New(br As BlockReference, TenCK As String, SoluongCK As String, _RealName As String)
        BlockReference = br
        BRS.Add(br)
        RealName = _RealName

        ' L1 and L3 are rounded up to whole units before any sum, so 1200.3 becomes 1201.
        Dim L1 As Double = Math.Ceiling(br.DoubleProperty("L1", 0)), L3 As Double = Math.Ceiling(br.DoubleProperty("L3", 0))
        Dim L4 As Double = br.DoubleProperty("L4", 0), L5 As Double = br.DoubleProperty("L5", 0)
        Dim D1 As Double = br.DoubleProperty("D1", 0), D2 As Double = br.DoubleProperty("D2", 0)
        Dim D3 As Double = br.DoubleProperty("C1", 0), D4 As Double = br.DoubleProperty("C2", 0)
        Dim M As Double = ToDouble(br.Attribute("M", Nothing), 0)
        ' DKT text such as "%%C10a200" loses its diameter markers and splits on a, A or @, giving
        ' [10, 200]; a single number serves as both diameter and spacing.
        Dim dkt As List(Of Double) = br.Attribute("DKT", Nothing).[Rem]("%%C", "%%c", "d").SplitToDouble("a", "A", "@")
        Dim diameter As Double = dkt.FirstOrDefault, bc As Double = dkt.LastOrDefault
        ' A zero spacing would divide by zero in the SL1 count below.
        If bc = 0 Then bc = -1
        If Me.RealName.Any("THEP-LOAI 1") Then
            Me.Block = "TH.2"
            ' Round with step 1 rounds up to a whole number: 1201 + 300.2 gives 1502.
            Me.L2 = Round(L1 + L3, 1).ToString
            ' When the M attribute is not positive, M falls back to ten diameters: diameter 12
            ' gives 120.
            Me.M = Round(If(M > 0, M, 10 * diameter)).ToString("0")
        ElseIf Me.RealName.Any("THEP-LOAI 2") Then
            Me.Block = "TH.9"
            Me.L1 = Round(L4).ToString
            Me.L2 = Round(L1 + L3, 1).ToString
            Me.L3 = Round(L5).ToString
        ElseIf Me.RealName.Any("THEP-LOAI 3") Then
            Me.Block = "TH.3"
            Me.L2 = Round(L1 + L3, 1).ToString
            Me.M = Round(If(M > 0, M, 10 * diameter)).ToString("0")
        ElseIf Me.RealName.Any("THEP-LOAI 4") Then
            Me.Block = "TH.70"
            Me.L1 = Round(L1 + L3, 1).ToString : Me.L2 = Round(L4, 1).ToString
            Me.L3 = Round(L5, 1).ToString : Me.L4 = Round(D3, 1).ToString
            Me.L5 = Round(D4, 1).ToString
            ' Only this shape copies leg1 and leg2 across.
            Me.LEG1 = br.Property("leg1", Nothing) : Me.LEG2 = br.Property("leg2", Nothing)
        End If

        ' GetDAI reads the L1–L5 and M just assigned above, so it must stay after the shape
        ' branches, and the diameter.
        Me.DK = diameter.ToString
        Me.GetDAI()

        Me.CauKien = TenCK
        ' Key is the block code with dots replaced, so "TH.2" gives "TH_2".
        Me.Key = Block.Replace(".", "_") : Me.Name = Block
        ' An empty SH attribute falls back to the KHT attribute.
        Me.SH = If(br.Attribute("SH", Nothing) <> "", br.Attribute("SH", Nothing), br.Attribute("KHT", Nothing))
        ' Bar count from the span over the spacing, rounded up: D1 = 1000, D2 = 1000, spacing 200
        ' gives 10.
        Me.SL1 = Math.Ceiling((D1 + D2) / bc).ToString
        ' Total bars are the per-member count times the member quantity: 10 bars times 4 members
        ' gives 40; unparsable text counts as 0.
        Me.SLA = (ToDouble(SL1, 0) * ToDouble(SoluongCK, 0)).ToString

    End Sub

    ''' <summary>
    ''' Computes the cut length DAI from the dimension strings set by the first constructor for the
    ''' matched shape family, then passes it through Hieu_Chinh_Chieu_Daitk so that long bars get
    ''' the added length.
    ''' </summary>
    Sub GetDAI()
        If Me.RealName.Any("THEP-LOAI 1") Then
            Me.DAI = Me.L2
            Me.DAI = Hieu_Chinh_Chieu_Daitk(CDbl(DAI), ToDouble(DK, 0)).ToString
            Me.DT = Me.L2
        ElseIf Me.RealName.Any("THEP-LOAI 2") Then
            Me.DAI = Round(ToDouble(L1, 0) + ToDouble(L2, 0) + ToDouble(L3, 0), 1).ToString
            Me.DAI = Hieu_Chinh_Chieu_Daitk(CDbl(DAI), ToDouble(DK, 0)).ToString
            Me.DT = Me.DAI
        ElseIf Me.RealName.Any("THEP-LOAI 3") Then
            ' Third shape: straight length plus both ends; L2 = 1500 and M = 120 give 1740.
            Me.DAI = Round(ToDouble(L2, 0) + 2 * ToDouble(M, 0), 1).ToString
            Me.DAI = Hieu_Chinh_Chieu_Daitk(CDbl(DAI), ToDouble(DK, 0)).ToString
            Me.DT = Me.DAI
        ElseIf Me.RealName.Any("THEP-LOAI 4") Then
            ' Fourth shape: sum of all five segments before the long-bar adjustment.
            Me.DAI = Round(ToDouble(L1, 0) + ToDouble(L2, 0) + ToDouble(L3, 0) + ToDouble(L4, 0) + ToDouble(L5, 0), 1).ToString
            Me.DAI = Hieu_Chinh_Chieu_Daitk(CDbl(DAI), ToDouble(DK, 0)).ToString
            Me.DT = Me.DAI
        End If
    End Sub

    ''' <summary>
    ''' Rounds up to the next multiple of d: 123 becomes 125 with the default step 5, and 123.04
    ''' becomes 124 with step 1; negative values round toward zero.
    ''' </summary>
    Public Shared Function Round(dai As Double, Optional d As Double = 5) As Double
        Return d * Math.Ceiling(dai / d)
    End Function

    ''' <summary>
    ''' Empty instance; ReadFrom fills it through an object initializer and returns it bare when no
    ''' usable xdata exists.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Copies an existing schedule block's attributes as text, without recomputing; the shape code
    ''' is the block's own name, and an empty SH falls back to STT.
    ''' </summary>
    Sub New(br As BlockReference, TenCK As String)
        Me.CauKien = TenCK
        ''----------------------------------------------------------------------------------------------------
        Me.Key = br.RealName.Replace(".", "_") : Me.Name = br.RealName : Me.Block = br.RealName
        Me.SH = If(br.Attribute("SH", Nothing) <> "", br.Attribute("SH", Nothing), br.Attribute("STT", Nothing))
        Me.DK = br.Attribute("DK", Nothing) : Me.SL1 = br.Attribute("SL1", Nothing) : Me.SLA = br.Attribute("SLA", Nothing)
        Me.DAI = br.Attribute("DAI", Nothing) : Me.DT = br.Attribute("DT", Nothing)
        ''----------------------------------------------------------------------------------------------------
        Me.L1 = br.Attribute("L1", Nothing) : Me.L2 = br.Attribute("L2", Nothing)
        Me.L3 = br.Attribute("L3", Nothing) : Me.L4 = br.Attribute("L4", Nothing)
        Me.L5 = br.Attribute("L5", Nothing) : Me.L6 = br.Attribute("L6", Nothing)
        Me.L7 = br.Attribute("L7", Nothing) : Me.Buoc = br.Attribute("Buoc", Nothing)
        Me.A = br.Attribute("A", Nothing)
        Me.D = br.Attribute("D", Nothing) : Me.H = br.Attribute("H", Nothing)
        Me.R = br.Attribute("R", Nothing) : Me.M = br.Attribute("M", Nothing)
        Me.SV = br.Attribute("SV", Nothing)
    End Sub

    ''' <summary>
    ''' Reads every attribute reference of the block through the given transaction into Attributes
    ''' and AttributeIDs, then fills the display columns, each left empty when its tag is absent.
    ''' </summary>
    Sub New(br As BlockReference, tr As Transaction)
        Me.BlockReference = br
        For Each x In br.AttributeCollection
            Dim id As ObjectId = x
            Dim idt As AttributeReference = TryCast(tr.GetObject(id, OpenMode.ForRead), AttributeReference)
            ' Duplicate tags keep the first value and id seen, which keeps both dictionaries
            ' aligned.
            If idt IsNot Nothing AndAlso Not Attributes.ContainsKey(idt.Tag) AndAlso Not AttributeIDs.ContainsKey(idt.Tag) Then
                Attributes.Add(idt.Tag, idt.TextString) : AttributeIDs.Add(idt.Tag, id)
            End If
        Next
        Me.STT = If(Attributes.ContainsKey("SH"), Attributes("SH"), "")

        Me.DuongKinh = If(Attributes.ContainsKey("DK"), Attributes("DK"), "")
        Me.ChieuDai = If(Attributes.ContainsKey("DAI"), Attributes("DAI"), "")
        Me.OneCK = If(Attributes.ContainsKey("SL1"), Attributes("SL1"), "")
        Me.ToanBo = If(Attributes.ContainsKey("SLA"), Attributes("SLA"), "")
        Me.TongChieuDai = If(Attributes.ContainsKey("DT"), Attributes("DT"), "")
        Me.TrongLuong = If(Attributes.ContainsKey("TL"), Attributes("TL"), "")
    End Sub

    ''' <summary>
    ''' Display columns filled by the third constructor or by Convert.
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

    ''' <summary>
    ''' Schedule values that SaveTo writes and ReadFrom reads, in this order from CauKien on.
    ''' </summary>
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

    ''' <summary>
    ''' Copies the schedule values into the display columns and derives total length and weight.
    ''' </summary>
    Public Sub Convert()
        Me.STT = SH
        Me.DuongKinh = DK
        Me.ChieuDai = DAI
        Me.OneCK = SL1
        Me.ToanBo = SLA
        ' Total length is DAI times SLA over 1000: 1740 × 40 × 0.001 gives 69.6.
        DT = (ToDouble(DAI, 0) * ToDouble(SLA, 0) * 0.001).ToString(3)
        ' TL parses DT back from its formatted text, so any rounding in DT carries into the
        ' weight: diameter 10 and DT 69.6 give 100 × 0.006165376 × 69.6 ≈ 42.91.
        TL = (ToDouble(DuongKinh, 0) ^ 2 * 0.006165376 * ToDouble(DT, 0)).ToString(2)
    End Sub

    Public Property Image As Bitmap
    ''' <summary>
    ''' Returns a rotated copy of the curve in which its longest exploded segment lies along the X
    ''' axis, rotating about the point MiddleCenter gives for that segment; the curve must explode
    ''' into at least one curve.
    ''' </summary>
    Public Shared Function AlignMaxLengthToXAxis(cv As Curve) As Curve
        Dim fs = Ents.Explode(cv).OfType(Of Curve).OrderBy(Function(x) x.Length()).ToList()
        Dim cv1 = fs.LastOrDefault()
        Dim aligned As Curve = cv.Clone()
        aligned.TransformBy(Matrix3d.Rotation(-cv1.StartPoint.GetAngleTo(cv1.EndPoint), Vector3d.ZAxis, Mat_Bang_Dam.GeometryExtensions.MiddleCenter(cv1)))
        Return aligned
    End Function
    Public Sub SaveTo(d1 As DBObject)
        ' The xdata order here must match the indexes ReadFrom uses: CauKien at 1 through SV at 22
        ' and A at 23, after the application name.
        d1.AddXdata(XName, CauKien, Key, Name, Block, SH, DK, SL1, SLA, DAI, L1, L2, L3, L4, L5, L6, L7, Buoc, D, H, R, M, SV, A)
    End Sub

    ''' <summary>
    ''' Shape codes that ReadFrom may re-measure and that DrawCurve can draw from BlockTHVector.
    ''' </summary>
    Public Shared Property SupportSteelDrawing = New List(Of String) From {"TH.2", "TH.3", "TH.6", "TH.9", "TH.14", "TH.21", "TH.25", "TH.100"}
    ''' <summary>
    ''' Rebuilds a SteelInfor from XName xdata on an object; for a curve with a listed shape code it
    ''' re-measures the geometry, updates lengths and writes the record back, so reading can change
    ''' the drawing.
    ''' </summary>
    Public Shared Function ReadFrom(d As DBObject) As SteelInfor
        Dim xd As ResultBuffer = d.GetXDataForApplication(XName)
        If xd IsNot Nothing Then
            Dim xds = xd.AsArray()
            ' Records with fewer than 22 entries produce an empty SteelInfor with no Entity.
            If xds.Length >= 22 Then
                Dim st As New SteelInfor With {.CauKien = xds(1).Value.ToString, .Key = xds(2).Value.ToString, .Name = xds(3).Value.ToString,
                                                .Block = xds(4).Value.ToString, .SH = xds(5).Value.ToString, .DK = xds(6).Value.ToString,
                                                .SL1 = xds(7).Value.ToString, .SLA = xds(8).Value.ToString, .DAI = xds(9).Value.ToString,
                                                .L1 = xds(10).Value.ToString, .L2 = xds(11).Value.ToString, .L3 = xds(12).Value.ToString,
                                                .L4 = xds(13).Value.ToString, .L5 = xds(14).Value.ToString, .L6 = xds(15).Value.ToString,
                                                .L7 = xds(16).Value.ToString, .Buoc = xds(17).Value.ToString, .D = xds(18).Value.ToString,
                                                .H = xds(19).Value.ToString, .R = xds(20).Value.ToString, .M = xds(21).Value.ToString}
                If xds.Length >= 24 Then st.A = xds(23).Value.ToString
                ' A 22-entry record holds one fewer value before Buoc, so Buoc through SV are
                ' taken one slot earlier (16 to 21) and L7 and Buoc read the same slot.
                If xds.Length >= 23 Then
                    st.SV = xds(22).Value.ToString
                Else
                    st.Buoc = xds(16).Value.ToString
                    st.D = xds(17).Value.ToString
                    st.H = xds(18).Value.ToString
                    st.R = xds(19).Value.ToString
                    st.M = xds(20).Value.ToString
                    st.SV = xds(21).Value.ToString
                End If
                Dim recalc As Boolean = True
                Dim d1 As Curve = TryCast(d, Curve)
                If recalc AndAlso d1 IsNot Nothing AndAlso SupportSteelDrawing.Contains(st.Block) Then
                    Dim fc As Curve = d1.Clone
                    Try
                        ' Explodes a copy, drops arcs, joins the rest and keeps the longest
                        ' result; if this throws, fc stays whatever was last assigned, at first
                        ' the plain clone.
                        fc = Mat_Bang_Dam.Curves.TryCombine(AnalyzerLayers.RemoveArcs(Ents.Explode(fc).ToList(Of Curve)(Nothing), 0.1), False, 3).OfType(Of Curve).OrderBy(Function(x) x.Length).LastOrDefault
                        ' Only a joined curve longer than 65 % of the original is flattened: 700
                        ' against 1000 qualifies, 600 does not.
                        If fc IsNot Nothing AndAlso fc.Length > 0.65 * d1.Length Then fc = AnalyzerLayers.Flatten(fc)
                    Catch ex As Exception

                    End Try

                    Dim mcData = d.GetXDataForApplication(XMC), mbData = d.GetXDataForApplication(XMB), mdData = d.GetXDataForApplication(XMD)
                    ' When IsNN is false for both the XMD and XMC data and the code is one of
                    ' these shapes, the joined curve is handed to FindMatchSteel.
                    If Not sxBasic.VbLanguageExts.IsNN(mdData) AndAlso Not sxBasic.VbLanguageExts.IsNN(mcData) AndAlso (st.Block.Eq("TH.2") OrElse st.Block.Eq("TH.6") OrElse st.Block.Eq("TH.9") OrElse
                    st.Block.Eq("TH.14") OrElse st.Block.Eq("TH.21") OrElse st.Block.Eq("TH.25") OrElse
                    st.Block.Eq("TH.100")) Then
                        st.FindMatchSteel(fc, False)
                    ElseIf st.Block.Eq("TH.3") Then
                        ' Bar length is read as the width of the curve after its longest segment
                        ' is turned level: a width of 1499.6 gives L2 = 1500 and, with M = 120,
                        ' DAI = 1740.
                        Dim newCurve = AlignMaxLengthToXAxis(fc)
                        st.L2 = Math.Round(newCurve.Width, 0).ToString("0")
                        st.DAI = (CDouble(st.L2, 0) + 2 * CDouble(st.M, 0)).ToString("0")
                        st.L2 = (CDouble(st.DAI, 0) - 2 * CDouble(st.M, 0)).ToString("0")
                    Else
                        If mbData IsNot Nothing Then
                            If st.Block.Eq("TH.14") Then
                                st.FindMatchSteel(fc, False)
                            ElseIf st.Block.Eq("TH.16") Then
                                st.D = fc.Width.RoundTo(0).ToString("0")
                                st.DAI = (CDouble(st.D, 0) * 3.14 + 2 * CDouble(st.M, 0)).ToString("0")
                            End If
                        Else
                            If st.Block.Eq("TH.16") Then
                                st.D = fc.Length.RoundTo(0).ToString("0")
                                st.DAI = (CDouble(st.D, 0) * 3.14 + 2 * CDouble(st.M, 0)).ToString("0")
                            ElseIf st.Block.Eq("TH.14") Then
                                If mdData IsNot Nothing Then
                                    st.L2 = fc.Length.RoundTo(0).ToString("0")
                                    ' Closed stirrup: twice each side plus two ends; L1 = 200, L2
                                    ' = 400 and M = 80 give 1360.
                                    st.DAI = (CDouble(st.L1, 0) * 2 + CDouble(st.L2, 0) * 2 + 2 * CDouble(st.M, 0)).ToString("0")
                                ElseIf mcData IsNot Nothing Then
                                    st.L1 = fc.Length.RoundTo(0).ToString("0")
                                    st.DAI = (CDouble(st.L1, 0) * 2 + CDouble(st.L2, 0) * 2 + 2 * CDouble(st.M, 0)).ToString("0")
                                End If
                            End If
                        End If
                    End If
                    Dim rewrite = True
                    If rewrite Then
                        ' Writing xdata from outside a command needs the document lock; the object
                        ' is opened for write even if erased, and the commit persists the
                        ' recomputed record.
                        Using Curs.Document.LockDocument
                            Using tr = Curs.Start(Nothing)
                                Dim db = tr.GetObject(d1.ObjectId, OpenMode.ForWrite, True, False)
                                st.SaveTo(db)
                                tr.Commit()
                            End Using
                        End Using

                    End If

                End If
                ' GetMarkup later positions its text from this entity's bounds.
                st.Entity = TryCast(d, Entity)
                Return st
            End If
        End If
        Return New SteelInfor
    End Function

    ''' <summary>
    ''' Adds length to bars longer than 11700 with diameter 10 or more, one Neo_thep_MD() × diameter
    ''' for each extra piece counted; if that factor were 40 with diameter 20, 12000 would gain 800
    ''' × Int(11199 / 10900) = 800 and become 12800.
    ''' </summary>
    Public Shared Function Hieu_Chinh_Chieu_Daitk(tL As Double, tD As Double) As String
        If tL <= 11700 Or tD < 10 Then
            Return tL
        Else
            Dim hs = Neo_thep_MD() * tD
            Dim so_ngay = Int((tL - hs - 1) / (11700 - hs))
            Return tL + hs * so_ngay
        End If
    End Function
    ''' <summary>
    ''' Builds the section symbol for this bar: with isMD true a straight shape is turned to
    ''' vertical, otherwise straight shapes become a BLOCK.TC reference at the origin; stirrups and
    ''' circles become a single line of L2, L1 or D. Other codes give Nothing.
    ''' </summary>
    Public Function DrawMBMC(isMD As Boolean) As Entity
        If isMD Then
            If Block.Eq("TH.2") OrElse Block.Eq("TH.3") OrElse Block.Eq("TH.6") OrElse Block.Eq("TH.9") Then
                Dim cv = DrawCurve()
                ' A quarter turn clockwise about the origin turns the horizontal shape vertical.
                If cv.IsNN Then cv.TransformBy(Matrix3d.Rotation(-Math.PI / 2, Vector3d.ZAxis, Point3d.Origin))
                Return cv
            ElseIf Block.Eq("TH.14") Then
                Return Curves.FromVertexs(Point3d.Origin, Point3d.Origin.Move(0, CDouble(L2, 0), 0))
            ElseIf Block.Eq("TH.16") Then
                Return Curves.FromVertexs(Point3d.Origin, Point3d.Origin.Move(0, CDouble(D, 0), 0))
            End If
        Else
            If Block.Eq("TH.2") OrElse Block.Eq("TH.3") OrElse Block.Eq("TH.6") OrElse Block.Eq("TH.9") Then
                Dim id = Mat_Bang_Dam.Tbls.Search(HostApplicationServices.WorkingDatabase, "BLOCK.TC", Mat_Bang_Dam.Tbls.TBType.Block)
                ' Nothing is returned when the drawing has no BLOCK.TC definition.
                If id <> ObjectId.Null Then
                    Return New BlockReference(Point3d.Origin, id)
                End If
            ElseIf Block.Eq("TH.14") Then
                Return Curves.FromVertexs(Point3d.Origin, Point3d.Origin.Move(CDouble(L1, 0), 0, 0))
            ElseIf Block.Eq("TH.16") Then
                Return Curves.FromVertexs(Point3d.Origin, Point3d.Origin.Move(CDouble(D, 0), 0, 0))
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Draws the bar's shape from the origin using its dimension strings, unparsable ones counting
    ''' as 0, and returns Nothing for codes it cannot draw.
    ''' </summary>
    Public Function DrawCurve() As Curve
        Dim Curve As Curve = Nothing
        If Block.ToUpper = "TH.2" Then
            Curve = Curves.FromVertexs(Point3d.Origin, Point3d.Origin.Move(CDouble(L2, 0), 0, 0))
        ElseIf Block.ToUpper = "TH.3" Then
            ' Stretches the template outline to width L2: points right of its X midpoint shift by
            ' L2 minus the template width, so a template spanning 0 to 100 with L2 = 1500 shifts
            ' them by 1400.
            Dim Pts3 As List(Of Point3d) = BlockTHVector(Block)
            Dim Pts = New List(Of Point3d)
            Dim W As Double = CDouble(L2, 0)
            Dim Xmin As Double = Pts3.Min(Function(x) x.X)
            Dim Xmax As Double = Pts3.Max(Function(x) x.X)
            For i = 0 To Pts3.Count - 1
                Dim Pt = Pts3(i)
                If Pt.X > 0.5 * (Xmin + Xmax) Then
                    Pts.Add(Pt.Move(W - (Xmax - Xmin), 0, 0))
                Else
                    Pts.Add(Pt)
                End If
            Next
            Curve = Curves.FromVertexs(Pts.ToArray)
        ElseIf Block.ToUpper = "TH.9" Then
            ' Four points: up L1, across L2, then down L3 from the top.
            Curve = Curves.FromVertexs(Point3d.Origin, Point3d.Origin.Move(0, CDouble(L1, 0), 0),
                    Point3d.Origin.Move(CDouble(L2, 0), CDouble(L1, 0), 0), Point3d.Origin.Move(CDouble(L2, 0), CDouble(L1, 0) - CDouble(L3, 0), 0))
        ElseIf Block.ToUpper = "TH.6" Then
            Curve = Curves.FromVertexs(Point3d.Origin, Point3d.Origin.Move(0, CDouble(L1, 0), 0), Point3d.Origin.Move(CDouble(L2, 0), CDouble(L1, 0), 0))
        ElseIf Block.ToUpper = "TH.14" Then
            Dim nombu = False
            If nombu Then
                Curve = Curves.FromVertexs(Point3d.Origin.Move(CDouble(L2, 0) + CDouble(M, 0), CDouble(L1, 0), 0), Point3d.Origin.Move(0, CDouble(L1, 0), 0), Point3d.Origin, Point3d.Origin.Move(CDouble(L2, 0), 0, 0), Point3d.Origin.Move(CDouble(L2, 0), CDouble(L1, 0) + CDouble(M, 0), 0))
            Else
                REM Clockwise
                Dim A = 20
                Curve = New Polyline
                Dim pl As Polyline = New Polyline() : pl.SetDatabaseDefaults()
                ' Closed stirrup of L1 by L2 with corners cut by A = 20; vertices 0 and 9 to 11
                ' make the overlapping hook ends.
                Dim a1 = 0, a2 = 0, a3 = 0
                Dim b1 = CDouble(L1, 0), b2 = CDouble(L2, 0)
                pl.AddVertexAt(0, New Point2d(b1 - a1 - A - A, b2 - a1 - A), 0, 0, 0)
                pl.AddVertexAt(1, New Point2d(b1 - a1 - A, b2 - a1), 0, 0, 0)
                pl.AddVertexAt(2, New Point2d(b1 - a1, b2 - a1 - A), 0, 0, 0)
                pl.AddVertexAt(3, New Point2d(b1 - a1, a3 + a1 + A), 0, 0, 0)
                pl.AddVertexAt(4, New Point2d(b1 - a1 - A, a3 + a1), 0, 0, 0)
                pl.AddVertexAt(5, New Point2d(a2 + a1 + A, a3 + a1), 0, 0, 0)
                pl.AddVertexAt(6, New Point2d(a2 + a1, a3 + a1 + A), 0, 0, 0)
                pl.AddVertexAt(7, New Point2d(a2 + a1, b2 - a1 - A), 0, 0, 0)
                pl.AddVertexAt(8, New Point2d(a2 + a1 + A, b2 - a1), 0, 0, 0)
                pl.AddVertexAt(9, New Point2d(b1 - a1 - A, b2 - a1), 0, 0, 0)
                pl.AddVertexAt(10, New Point2d(b1 - a1, b2 - a1 - A), 0, 0, 0)
                pl.AddVertexAt(11, New Point2d(b1 - a1 - A, b2 - a1 - A - A), 0, 0, 0)

                ' A cancels in the bulge, giving about −0.4142, the tangent of a quarter of 90°,
                ' so each corner segment is a clockwise quarter arc.
                pl.SetBulgeAt(3, -(A / 3.4142) / (A / 1.4142))
                pl.SetBulgeAt(5, -(A / 3.4142) / (A / 1.4142))
                pl.SetBulgeAt(7, -(A / 3.4142) / (A / 1.4142))
                pl.SetBulgeAt(9, -(A / 3.4142) / (A / 1.4142))
                pl.SetBulgeAt(1, -(A / 3.4142) / (A / 1.4142))

                Curve = pl
            End If
        ElseIf Block.ToUpper = "TH.16" Then
            ' Circle radius is half of D.
            Curve = New Circle(Point3d.Origin, Vector3d.ZAxis, 1 / 2 * CDouble(D, 0))
        Else
            If SupportSteelDrawing.Contains(Block) Then Curve = Curves.FromVertexs(BlockTHVector(Block).ToArray)
        End If
        If sxBasic.VbLanguageExts.IsNN(Curve) Then
            ' Colour index 256 makes the curve follow its layer.
            Curve.ColorIndex = 256 : Curve.SetLayer(LA_TC())
        End If
        Return Curve
    End Function

    ''' <summary>
    ''' Reapplies the long-bar adjustment to DAI, and when the result differs from DAI by more than
    ''' Eq allows with a tolerance of 1, updates DAI and recomputes DT and TL as Convert does.
    ''' </summary>
    Friend Sub Hieu_Chinh_Chieu_Dai()
        Dim d = CDouble(Hieu_Chinh_Chieu_Daitk(DAI, DK), 0)
        If Not d.Eq(CDouble(DAI, 0), 1) Then
            DAI = d
            DT = DAI * SLA / 1000
            TL = DK ^ 2 * 0.006165376 * DT
        End If
    End Sub

    Friend Function GetMarkup() As List(Of Entity)
        ' Text height is 5 % of the view size capped at 50: a view of 400 gives 20, one of 2000
        ' gives 50.
        Dim textHeight = Math.Min(50, 0.05 * CDouble(Sysvar.GetString("VIEWsize"), 0))
        Dim rt = New List(Of Entity)
        Dim txt As New DBText() With {.Height = textHeight}
        Try
            ' Shows members as SLA over SL1: 40 bars at 10 per member gives "(SL:4)".
            txt.TextString = CauKien & "(SL:" & (SLA / SL1) & ")"
            txt.SetTextStyle("STEXT")
            txt.SetLayer(LA_TEXT)
            txt.VerticalMode = TextVerticalMode.TextVerticalMid
            txt.HorizontalMode = TextHorizontalMode.TextCenter
            txt.Position = Entity.Bounds.Value.MiddleCenter
            txt.WidthFactor = 0.7
            txt.ColorIndex = 1
            rt.Add(txt)
        Catch ex As Exception

        End Try
        Try
            ' The second label copies the first label's style and layer and sits 1.5 text heights
            ' lower; a failure in either block only leaves out that label.
            txt = TryCast(txt.Clone, DBText)
            txt.TextString = SL1 & "%%C" & DK & "(L=" & DAI & ")"
            txt.Position = Entity.Bounds.Value.MiddleCenter.Move(0, -textHeight * 1.5, 0)
            txt.ColorIndex = 1
            rt.Add(txt)
        Catch ex As Exception

        End Try

        Return rt
    End Function

End Class
End Namespace

' Holds the parameters of one linear element (widths, offsets, heights, bar specs and level),
' stores them as XData on a drawing entity and rebuilds them from it. SaveTo writes the values in
' a fixed order, and ReadFrom reads them back by position. When the source object is a
' RotatedDimension, ReadFrom also takes the endpoints P01 and P02 from its extension-line points
' and derives offset axis and edge curves from them. UpdateFrom later rebuilds the axis curves
' from P01 and P02 after B or Dx change. Eq compares two instances field by field.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.sxGeo

Namespace Mat_Bang_Dam
Public Class GiangMong
    Public Property Name As String
    Public Property LoaiMong As String
    Public Line As Line
    Public Curve As Curve
    Public CLeft As Curve
    Public CRight As Curve
    Public BCurve As Line
    Public BLeft As Curve
    Public BRight As Curve

    Public Property B As Double
    Public Property Dx As Double
    Public Property W As Double
    Public Property DWx As Double
    Public BHx As String = ""
    Public BHy As String = ""
    Public isCount As Boolean = False
    Public Property H As Double
    Public Property L As Double
    ''' <summary>
    ''' Rebuilds Curve, Line, CLeft and CRight from P01 and P02 with the current B and Dx, repeating
    ''' the first half of ReadFrom's geometry; BLeft, BRight and BCurve are left as they were. P01
    ''' and P02 must differ, since the offset direction comes from the vector between them.
    ''' </summary>
    Friend Sub UpdateFrom()
        P1 = Me.P01
        P2 = Me.P02

        Curve = New Line(P1, P2)
        Line = New Line(P1, P2)

        ' Turning the P1→P2 direction a quarter turn about Z gives the unit side vector vn; for
        ' P1=(0,0), P2=(10,0), vn=(0,1).
        Dim V As Vector3d = P1.GetVectorTo(P2)
        V = V.RotateBy(90 * sxMath.cDegree, Vector3d.ZAxis)
        Dim vn As Vector3d = V.GetNormal
        ' P1 and P2 are moved by the same amount as Curve so they stay on the shifted axis; with
        ' B=400 and Dx=50 the shift is 150.
        P1 += vn * (0.5 * B - Dx)
        P2 += vn * (0.5 * B - Dx)

        Curve.TransformBy(Matrix3d.Displacement((vn) * (0.5 * B - Dx)))
        ' Each edge is cloned from the shifted axis, so CLeft and CRight are independent copies.
        ' In the example above, CLeft lies at y=350 and CRight at y=-50, so the reference line
        ' sits Dx inside the CRight edge.
        CLeft = TryCast(Curve.Clone(), Curve)
        CLeft.TransformBy(Matrix3d.Displacement((vn) * 0.5 * B))
        CLeft.ColorIndex = 1
        CRight = TryCast(Curve.Clone(), Curve)
        CRight.TransformBy(Matrix3d.Displacement(-(vn) * 0.5 * B))
        CRight.ColorIndex = 2
    End Sub
    Public Property Hd As Double
    Public Property H1 As Double
    Public Property H2 As Double
    Public ReadOnly Property Hdm As Double
        Get
            ' Sum of the two heights plus 0.1; for example, H1=0.5 and H2=0.3 give 0.9. It is
            ' written by SaveTo but never read back.
            Return H1 + H2 + 0.1
        End Get
    End Property

    Public Property ThanhSo1SL As Integer
    Public Property ThanhSo1D As Integer
    Public Property ThanhSo2D As Integer
    Public Property ThanhSo2A As Double
    Public Property ThepTangCuong As Boolean
    Public Property ThanhFaSL As Integer
    Public Property ThanhFaD As Integer
    Public Property ThanhDaiD As Integer
    Public Property ThanhDaiA As Double
    Public Property ThanhSo3SL As Integer
    Public Property ThanhSo3D As Integer
    Public Property ThanhSo4SL As Integer
    Public Property ThanhSo4D As Integer
    Public Property ThanhSo5SL As Integer
    Public Property ThanhSo5D As Integer
    Public Property CaoDo As Double
    ''' <summary>
    ''' Width on the DWx side of the reference line; BP is the rest of W. For example, W=1000 and
    ''' DWx=300 give BT=300 and BP=700.
    ''' </summary>
    Public ReadOnly Property BT As Double
        Get
            Return DWx
        End Get
    End Property

    Public ReadOnly Property BP As Double
        Get
            Return W - DWx
        End Get
    End Property

    Public Property GetBT As Double
    Public Property GetBP As Double
    ''' <summary>
    ''' Unit vector along P01→P02, not perpendicular to it.
    ''' </summary>
    Public ReadOnly Property Normal As Vector3d
        Get
            Return P01.GetVectorTo(P02).GetNormal
        End Get
    End Property
    Public Property P01 As Point3d
    Public Property P02 As Point3d
    Public Property Delta As Double
    Public BList As String = ""
    Public HList As String = ""
    Public LList As String = ""
    Public Function GetTXT() As String
        Return Name & "?"
    End Function
    ''' <summary>
    ''' Returns only B, in parentheses after the splitter; for example, B=400 gives "-(400)".
    ''' </summary>
    Public Function GetBxH(Optional splitter As String = "-") As String
        Return splitter & "(" & B & ")"
    End Function
    ''' <summary>
    ''' Application name under which SaveTo writes and ReadFrom reads this element's XData.
    ''' </summary>
    Public Const XName As String = "MIVELIA.MBD.GM"
    Public Const XMIA As String = "MIVELIA.MBD.GM.MIA"
    Public Const XFIL As String = "MIVELIA.MBD.GM.FIL"
    Public Const XMIA1 As String = "MIVELIA.MBD.GM.MIA1"
    Public Const XFIL1 As String = "MIVELIA.MBD.GM.FIL1"
    Public Const XBEA As String = "MIVELIA.MBD.GM.BEA"
    Public Const XNameHatch As String = "MIVELIA.GM.HAT"
    Public Const XNameGrid As String = "MIVELIA.GM.GRI"
    Public Const XLT As String = "MIVELIA.GM.LT"
    Public Const XST As String = "MIVELIA.GM.ST"
    Public Const XMB As String = "MIVELIA.GM.MB"
    Public P1 As Point3d = Point3d.Origin
    Public P2 As Point3d = Point3d.Origin
    ''' <summary>
    ''' The argument order here fixes the positions ReadFrom reads: Name at 1, B to DWx at 2–6,
    ''' LoaiMong at 7, H1 and H2 at 8–9, Hdm at 10, bar specs at 11–18 and CaoDo at 19. Bar specs
    ''' are written as count "f" diameter or diameter "A" spacing, and ThepTangCuong as 1 or 0.
    ''' </summary>
    Public Sub SaveTo(ent As Entity)
        Xdatas.AddXdata(ent, XName, Name,
                        B,
                        H, Dx, W, DWx,
                        LoaiMong & "",
                        H1, H2, Hdm,
                        ThanhSo1SL & "f" & ThanhSo1D,
                ThanhSo2D & "A" & ThanhSo2A,
                    If(ThepTangCuong, 1, 0),
                     ThanhFaSL & "f" & ThanhFaD,
                    ThanhDaiD & "A" & ThanhDaiA,
                    ThanhSo3SL & "f" & ThanhSo3D,
                    ThanhSo4SL & "f" & ThanhSo4D,
                    ThanhSo5SL & "f" & ThanhSo5D,
                     CaoDo
                         )

    End Sub
    ''' <summary>
    ''' Set only when ReadFrom built the instance from a RotatedDimension; otherwise it stays Null.
    ''' </summary>
    Public ObjectId As ObjectId = ObjectId.Null
    Public Count As Integer = 1
    ''' <summary>
    ''' ReadFrom adds the source dimension here and also keeps it in RD.
    ''' </summary>
    Public RDS As New List(Of RotatedDimension)
    Public RD As RotatedDimension = Nothing
    ''' <summary>
    ''' Returns a default instance, not Nothing, when the object has no XData for XName or too few
    ''' values, so callers cannot tell a missing record from an empty one by null checks.
    ''' </summary>
    Public Shared Function ReadFrom(d As DBObject) As GiangMong
        Dim xd As ResultBuffer = d.GetXDataForApplication(XName)
        If Not xd Is Nothing Then
            Dim TVS() As TypedValue = xd.AsArray
            ' Fewer than 11 values means the required positions 1–9 may be absent, so parsing
            ' stops here.
            If TVS.Length < 11 Then Return New GiangMong
            Dim GM As New GiangMong With {.Name = TVS(1).Value.ToString,
                   .B = CDouble(TVS(2).Value.ToString, 0),
                   .H = CDouble(TVS(3).Value.ToString, 0),
                    .Dx = CDouble(TVS(4).Value.ToString, 0),
                    .W = CDouble(TVS(5).Value.ToString, 0),
                    .DWx = CDouble(TVS(6).Value.ToString, 0),
                    .LoaiMong = TVS(7).Value.ToString,
                    .H1 = CDouble(TVS(8).Value.ToString, 0),
                    .H2 = CDouble(TVS(9).Value.ToString, 0)
                    }
            ' Bar specs at 11–18 are read only from records long enough to hold them; shorter
            ' records keep zero for all of them.
            If TVS.Length >= 19 Then
                Dim ss As List(Of Double)
                ' The spec text is split on the listed separators; for example, "4f16" gives [4,
                ' 16], so ThanhSo1SL=4 and ThanhSo1D=16. A pair is kept only when both parts are
                ' positive, and otherwise both fields stay 0. Doubles are narrowed implicitly to
                ' Integer fields.
                ss = TVS(11).Value.ToString.SplitToDoubleExtra({"@", "A", "F", "a", "f", "Ø"})
                If ss.Count > 1 AndAlso ss(0) > 0 AndAlso ss(1) > 0 Then
                    GM.ThanhSo1SL = ss(0)
                    GM.ThanhSo1D = ss(1)
                End If
                ' This spec is read as diameter then spacing; for example, "10A200" gives
                ' ThanhSo2D=10 and ThanhSo2A=200.
                ss = TVS(12).Value.ToString.SplitToDoubleExtra({"@", "A", "F", "a", "f", "Ø"})
                If ss.Count > 1 AndAlso ss(0) > 0 AndAlso ss(1) > 0 Then
                    GM.ThanhSo2D = ss(0)
                    GM.ThanhSo2A = ss(1)
                End If
                ' Any positive integer turns the flag on, matching the 1 or 0 that SaveTo writes.
                GM.ThepTangCuong = Maths.CInt(TVS(13).Value.ToString, 0) > 0

                ss = TVS(14).Value.ToString.SplitToDoubleExtra({"@", "A", "F", "a", "f", "Ø"})
                If ss.Count > 1 AndAlso ss(0) > 0 AndAlso ss(1) > 0 Then
                    GM.ThanhFaSL = ss(0)
                    GM.ThanhFaD = ss(1)
                End If
                ss = TVS(15).Value.ToString.SplitToDoubleExtra({"@", "A", "F", "a", "f", "Ø"})
                If ss.Count > 1 AndAlso ss(0) > 0 AndAlso ss(1) > 0 Then
                    GM.ThanhDaiD = ss(0)
                    GM.ThanhDaiA = ss(1)
                End If

                ss = TVS(16).Value.ToString.SplitToDoubleExtra({"@", "A", "F", "a", "f", "Ø"})
                If ss.Count > 1 AndAlso ss(0) > 0 AndAlso ss(1) > 0 Then
                    GM.ThanhSo3SL = ss(0)
                    GM.ThanhSo3D = ss(1)
                End If

                ss = TVS(17).Value.ToString.SplitToDoubleExtra({"@", "A", "F", "a", "f", "Ø"})
                If ss.Count > 1 AndAlso ss(0) > 0 AndAlso ss(1) > 0 Then
                    GM.ThanhSo4SL = ss(0)
                    GM.ThanhSo4D = ss(1)
                End If
                ss = TVS(18).Value.ToString.SplitToDoubleExtra({"@", "A", "F", "a", "f", "Ø"})
                If ss.Count > 1 AndAlso ss(0) > 0 AndAlso ss(1) > 0 Then
                    GM.ThanhSo5SL = ss(0)
                    GM.ThanhSo5D = ss(1)
                End If
            End If
            ' CaoDo is optional at index 19 and stays 0 when absent.
            If TVS.Length >= 20 Then
                GM.CaoDo = CDouble(TVS(19).Value.ToString, 0)
            End If
            ' Geometry is built only for RotatedDimension sources; for any other entity, every
            ' curve stays Nothing.
            Dim rtd = TryCast(d, RotatedDimension)
            If Not rtd Is Nothing Then

                GM.RDS.Add(rtd)
                GM.RD = rtd
                GM.P01 = rtd.XLine1Point.GetUpperLeft(rtd.XLine2Point)
                GM.P02 = rtd.XLine1Point.GetLowerRight(rtd.XLine2Point)

                GM.P1 = GM.P01
                GM.P2 = GM.P02

                GM.Curve = New Line(GM.P1, GM.P2)
                GM.Line = New Line(GM.P1, GM.P2)

                Dim V As Vector3d = GM.P1.GetVectorTo(GM.P2)
                V = V.RotateBy(90 * sxMath.cDegree, Vector3d.ZAxis)
                Dim vn As Vector3d = V.GetNormal
                GM.P1 += vn * (0.5 * GM.B - GM.Dx)
                GM.P2 += vn * (0.5 * GM.B - GM.Dx)

                GM.Curve.TransformBy(Matrix3d.Displacement((vn) * (0.5 * GM.B - GM.Dx)))
                GM.CLeft = TryCast(GM.Curve.Clone(), Curve)
                GM.CLeft.TransformBy(Matrix3d.Displacement((vn) * 0.5 * GM.B))
                GM.CLeft.ColorIndex = 1
                GM.CRight = TryCast(GM.Curve.Clone(), Curve)
                GM.CRight.TransformBy(Matrix3d.Displacement(-(vn) * 0.5 * GM.B))
                GM.CRight.ColorIndex = 2

                ' The outer edges are offset from the unshifted P01–P02 line. With W=1000 and
                ' DWx=300, BLeft lies 700 along vn, BRight lies 300 against it, and BCurve lies
                ' midway at 0.5*700 - 0.5*300 = 200.
                Dim bL As New Line(GM.P01, GM.P02)
                GM.BLeft = TryCast(bL.Clone, Curve)
                GM.BLeft.TransformBy(Matrix3d.Displacement((vn) * (GM.W - GM.DWx)))
                GM.BLeft.ColorIndex = 1

                GM.BRight = TryCast(bL.Clone, Curve)
                GM.BRight.TransformBy(Matrix3d.Displacement(-(vn) * (GM.DWx)))
                GM.BRight.ColorIndex = 2

                GM.BCurve = TryCast(bL.Clone, Line)
                GM.BCurve.TransformBy(Matrix3d.Displacement(0.5 * vn * (GM.W - GM.DWx) - 0.5 * vn * (GM.DWx)))

                GM.ObjectId = d.ObjectId
            End If
            Return GM
        End If
        Return New GiangMong
    End Function
    Public Const AppName As String = "MIVELIA.MBMB"
    ''' <summary>
    ''' Requires exact equality of doubles, so values must round-trip unchanged. H, CaoDo, the
    ''' geometry and the ObjectId are not compared.
    ''' </summary>
    Friend Function Eq(gm As GiangMong) As Boolean
        With gm
            If .Name = Name AndAlso
                .B = B AndAlso .W = W AndAlso .Dx = Dx AndAlso .DWx = DWx AndAlso
                .H1 = H1 AndAlso
                .H2 = H2 AndAlso
                .LoaiMong = LoaiMong AndAlso
                .ThepTangCuong = ThepTangCuong AndAlso
                .ThanhSo1D = ThanhSo1D AndAlso
                .ThanhSo1SL = ThanhSo1SL AndAlso
                .ThanhSo2A = ThanhSo2A AndAlso
                .ThanhSo2D = ThanhSo2D AndAlso
                .ThanhFaD = ThanhFaD AndAlso
                .ThanhFaSL = ThanhFaSL AndAlso
                .ThanhDaiA = ThanhDaiA AndAlso
                .ThanhDaiD = ThanhDaiD AndAlso
                .ThanhSo3SL = ThanhSo3SL AndAlso
                .ThanhSo3D = ThanhSo3D AndAlso
                .ThanhSo4SL = ThanhSo4SL AndAlso
                .ThanhSo4D = ThanhSo4D AndAlso
                .ThanhSo5SL = ThanhSo5SL AndAlso
                .ThanhSo5D = ThanhSo5D Then Return True
        End With
        Return False
    End Function
    Public BMS As New List(Of GiangMong)
End Class
End Namespace

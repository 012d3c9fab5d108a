' MongBang holds a member's section sizes and axis endpoints, stores them as xdata on a drawing
' entity, and rebuilds itself from a RotatedDimension that carries that xdata. ReadFrom parses the
' xdata, takes the axis from the dimension's extension-line points, and then calls UpdateFrom to
' build the offset outline curves. The outline uses B and Dx, while the BLeft/BRight pair uses W
' and DWx. Eq, IsPerTo and isConnectAt compare instances by their sizes, axis direction or
' endpoint proximity.
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Cadnet.MongBangAPI
Imports sxCMDS
Imports sxMATH
Imports sxTOOL
Imports sxXDATA
Imports Xdatas

Namespace Mat_Bang_Dam
Public Class MongBang
    Public Property Name As String
    Public Line As Line
    Public Curve As Curve
    Public CLeft As Curve
    Public CRight As Curve

    Public BLeft As Curve
    Public BRight As Curve


    Public Property B As Double
    Public Property Dx As Double
    Public Property W As Double
    Public Property DWx As Double
    Public BHx As String = ""
    Public BHy As String = ""
    Public isCount As Boolean = False
    ''' <summary>
    ''' chiều cao của móng
    ''' </summary>
    Public Property H As Double
    Public Property L As Double
    Public Property Hd As Double
    Public Property H1 As Double
    Public Property H2 As Double
    Public Property Hdm As Double

    ''' <summary>
    ''' BT and BP split W at DWx. For example, W=1200 and DWx=400 give BT=400 and BP=800.
    ''' </summary>
    ReadOnly Property BT As Double
        Get
            Return DWx
        End Get
    End Property
    ReadOnly Property BP As Double
        Get
            Return W - DWx
        End Get
    End Property
    Public Property GetBT As Double
    Public Property GetBP As Double
    ''' <summary>
    ''' Despite its name, this is the unit vector along the axis from P01 to P02, not a
    ''' perpendicular.
    ''' </summary>
    ReadOnly Property Normal As Vector3d
        Get
            Dim vt = P01.GetVectorTo(P02)
            Return vt.GetNormal
        End Get
    End Property

    Public Property P01 As Point3d
    Public Property P02 As Point3d

    Public BList As String = ""
    Public HList As String = ""
    Public LList As String = ""

    ''' <summary>
    ''' SaveTo writes and ReadFrom reads xdata under XName; the other names are not used in this
    ''' class.
    ''' </summary>
    Public Const XName As String = "MIVELIA.MBD.FOU"
    Public Const XMIA As String = "MIVELIA.MBD.FOU.MIA"
    Public Const XFIL As String = "MIVELIA.MBD.FOU.FIL"
    Public Const XMIA1 As String = "MIVELIA.MBD.FOU.MIA1"
    Public Const XFIL1 As String = "MIVELIA.MBD.FOU.FIL1"
    Public Const XBCN As String = "MIVELIA.MBD.FOU.BCN"
    Public Const XNameGrid As String = "MIVELIA.FOU.GRI"
    Public Const XLT As String = "MIVELIA.FOU.LT"
    Public Const XST As String = "MIVELIA.FOU.ST"
    Public Const XMB As String = "MIVELIA.FOU.MB"

    Public P1 As Point3d = Point3d.Origin
    Public P2 As Point3d = Point3d.Origin
    Public Property Delta As Double = 0

    Public Const AppName As String = "MIVELIA.MBMB"

    Public ObjectId As ObjectId = ObjectId.Null
    Public Count As Integer = 1
    Public RDS As New List(Of RotatedDimension)
    Public RD As RotatedDimension = Nothing

    Public BMS As New List(Of MongBang)
    Public MV1, MV2 As MongBang

    Public Function GetTXT() As String
        Return Name & "?"
    End Function
    Public Function IsPerTo(thatmb As MongBang) As Boolean
        Dim vt = P01.GetVectorTo(P02)
        ' Axis directions are compared as unit vectors with a 0.01 tolerance.
        Dim perp = vt.GetNormal.IsPerpendicularTo(thatmb.P01.GetVectorTo(thatmb.P02).GetNormal, New Tolerance(0.01, 0.01))
        Return perp
    End Function

    ''' <summary>
    ''' Only the seven section sizes are compared, each within 0.1. Name, L, Hd, Hdm and positions
    ''' are ignored.
    ''' </summary>
    Public Function Eq(thatmb As MongBang) As Boolean
        Return Maths.Eq(Me.B, thatmb.B, 0.1) _
            AndAlso Maths.Eq(Me.W, thatmb.W, 0.1) _
            AndAlso Maths.Eq(Me.Dx, thatmb.Dx, 0.1) _
            AndAlso Maths.Eq(Me.DWx, thatmb.DWx, 0.1) _
            AndAlso Maths.Eq(Me.H, thatmb.H, 0.1) _
            AndAlso Maths.Eq(Me.H1, thatmb.H1, 0.1) _
            AndAlso Maths.Eq(Me.H2, thatmb.H2, 0.1)
    End Function
    ''' <summary>
    ''' The point Coords.Near gives for pnear on this axis counts as a connection if either endpoint
    ''' of the other member lies within delta of it in 2D.
    ''' </summary>
    Public Function isConnectAt(thatmb As MongBang, pnear As Point3d, Optional delta As Double = 200) As Boolean

        Return Coords.Near(pnear, Me.P01, Me.P02).Dist2d(thatmb.P01) < delta _
            OrElse Coords.Near(pnear, Me.P01, Me.P02).Dist2d(thatmb.P02) < delta

    End Function

    Public Function GetBxH(Optional splitter As String = "-") As String
        ' H is not used here. B=600 with the default splitter gives "-(600)".
        Return splitter & "(" & B & ")"
    End Function
    Public Sub SaveTo(ent As Entity)
        ' ReadFrom expects Name at index 1 through Hdm at index 10 and needs at least 11 values,
        ' so this argument order must stay in step with it.
        Xdatas.AddXdata(ent, XName, Name, B, H, Dx, W, DWx, Hd, H1, H2, Hdm)
    End Sub
    ''' <summary>
    ''' Sets B, Dx, Name and the raw BHx/BHy strings; H and W stay 0. The four heights come from
    ''' stored application settings, with 750, 250, 250 and 1000 as defaults.
    ''' </summary>
    Public Shared Function ReadColumn(name As String, b As String, b0 As String, h0 As String, Optional Dx As String = "") As MongBang


        Dim vMongBang = New MongBang With {
           .B = CDouble(b, 0),
            .BHx = b0,
            .BHy = h0,
            .Dx = CDouble(Dx, 0),
            .Name = name
        }

        vMongBang.Hd = CDouble(GetSetting("SXCAD.MBD", "TaoMBWPF", "tbHd", "750"), 750)
        vMongBang.H1 = CDouble(GetSetting("SXCAD.MBD", "TaoMBWPF", "tbH1", "250"), 250)
        vMongBang.H2 = CDouble(GetSetting("SXCAD.MBD", "TaoMBWPF", "tbH2", "250"), 250)
        vMongBang.Hdm = CDouble(GetSetting("SXCAD.MBD", "TaoMBWPF", "tbHdm", "1000"), 1000)

        Return vMongBang
    End Function

    ''' <summary>
    ''' P01 and P02 must be set first. Line keeps the unshifted axis, while Curve, P1 and P2 move
    ''' sideways.
    ''' </summary>
    Friend Sub UpdateFrom()
        P1 = P01
        P2 = P02

        Curve = New Line(P1, P2)
        Line = New Line(P1, P2)
        Dim vectorBase As Vector3d
        Dim vt = P1.GetVectorTo(P2)
        ' The base vector is the axis direction rotated 90° counter-clockwise about Z.
        vt = vt.RotateBy(PI / 2, Vector3d.ZAxis)
        vectorBase = vt.GetNormal

        ' A B below 10 is scaled by 1000 in every offset here. For example, B=1000 and Dx=200
        ' shift the centre line by 300.
        P1 += vectorBase * (0.5 * B - Dx) * If(B < 10, 1000, 1)
        P2 += vectorBase * (0.5 * B - Dx) * If(B < 10, 1000, 1)

        Curve.TransformBy(Matrix3d.Displacement(vectorBase * (0.5 * B - Dx) * If(B < 10, 1000, 1)))

        CLeft = TryCast(Curve.Clone, Curve)
        ' CLeft and CRight sit B/2 on either side of the shifted centre. With B=1000 and Dx=200
        ' they lie at +800 and -200 from the axis, so Dx is the distance from the axis to the
        ' right edge.
        CLeft.TransformBy(Matrix3d.Displacement(vectorBase * 0.5 * B * If(B < 10, 1000, 1)))
        CLeft.ColorIndex = 1
        CRight = TryCast(Curve.Clone, Curve)
        CRight.TransformBy(Matrix3d.Displacement(-vectorBase * 0.5 * B * If(B < 10, 1000, 1)))
        CRight.ColorIndex = 2

    End Sub

    ''' <summary>
    ''' With no xdata or fewer than 11 values, this returns an empty MongBang. Geometry is filled in
    ''' only when d is a RotatedDimension.
    ''' </summary>
    Public Shared Function ReadFrom(d As DBObject) As MongBang

        Dim vrb = d.GetXDataForApplication(XName)

        If vrb IsNot Nothing Then
            Dim data = vrb.AsArray
            If data.Length >= 11 Then
                Dim mb As New MongBang With {
                    .Name = data(1).Value.ToString,
                    .B = CDouble(data(2).Value.ToString, 0),
                    .H = CDouble(data(3).Value.ToString, 0),
                    .Dx = CDouble(data(4).Value.ToString, 0),
                    .W = CDouble(data(5).Value.ToString, 0),
                    .DWx = CDouble(data(6).Value.ToString, 0),
                    .Hd = CDouble(data(7).Value.ToString, 0),
                    .H1 = CDouble(data(8).Value.ToString, 0),
                    .H2 = CDouble(data(9).Value.ToString, 0),
                    .Hdm = CDouble(data(10).Value.ToString, 0)
                }
                Dim rd = TryCast(d, RotatedDimension)
                If rd IsNot Nothing Then
                    mb.RDS.Add(rd)
                    mb.RD = rd
                    mb.P01 = GetUpperLeft(rd.XLine1Point, rd.XLine2Point)
                    mb.P02 = GetLowerRight(rd.XLine1Point, rd.XLine2Point)
                    mb.UpdateFrom()
                    Dim vectorBase As Vector3d
                    ' The shifted P1→P2 runs parallel to the axis, so this base vector points the
                    ' same way as in UpdateFrom.
                    Dim vt = mb.P1.GetVectorTo(mb.P2)
                    vt = vt.RotateBy(PI / 2, Vector3d.ZAxis)
                    vectorBase = vt.GetNormal

                    Dim l0 As New Line(mb.P01, mb.P02)
                    mb.BLeft = TryCast(l0.Clone, Curve)
                    ' These offsets start from the unshifted axis l0 and ignore the B<10 scaling.
                    ' With W=1200 and DWx=400, BLeft lies at +800 and BRight at -400.
                    mb.BLeft.TransformBy(Matrix3d.Displacement(vectorBase * (mb.W - mb.DWx)))
                    mb.BLeft.ColorIndex = 1
                    mb.BRight = TryCast(l0.Clone, Curve)
                    mb.BRight.TransformBy(Matrix3d.Displacement(-vectorBase * mb.DWx))
                    mb.BRight.ColorIndex = 2
                    mb.ObjectId = d.ObjectId
                End If
                Return mb
            End If
        End If
        Return New MongBang
    End Function


End Class

End Namespace

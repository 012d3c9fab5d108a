' Holds one beam's section and placement data and moves it between drawing entities and memory
' through extended data registered under XName. The Curve constructor and ReadFrom decode the same
' entry layout (Name, B, H, Dx, Bottom, Position and an optional Thick, from index 1 on), and
' SaveTo writes those values in that order. ReadFrom also rebuilds geometry from a
' RotatedDimension: a centre curve shifted by the Dx offset and two edge curves half the width to
' either side. ReadColumn builds a pair of child entries from text section lists, and the module
' orders two endpoints so every beam gets the same direction.
Option Explicit On
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Runtime
Imports CADApp = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.DatabaseServices
Imports cad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports Autodesk.AutoCAD.Geometry

Imports System.Windows
Imports System.Windows.Forms
Imports Autodesk.AutoCAD.Colors

Imports Autodesk.AutoCAD.Windows.ToolPalette


Namespace Mat_Bang_Dam
Public Class BeamInfor
    Public Const SOLID As String = "MIVELIA.MBD.BeamInfor.3DSOLID"
    Public Const Line3d As String = "MIVELIA.MBD.BeamInfor.3DLINE"
    Public Const XFIL As String = "MIVELIA.MBD.BEA.FIL"
    Public Property PropFrame As String
    Public Property Label As String
    Public ReadOnly Property BxH As String
        Get
            ' Math.Round uses banker's rounding by default, so a B of 250.5 shows as 250.
            Return Math.Round(B).ToString + "x" + Math.Round(H).ToString
        End Get
    End Property
    Public ReadOnly Property Length As Double
        Get
            ' Rounded to whole units. An attached Curve supplies the length, otherwise the plan
            ' distance from P01 to P02 is used, so an entry built by ReadColumn, whose points stay
            ' at the origin, returns 0.
            Return Math.Round(If(Curve IsNot Nothing, Curve.Length, P01.Dist2d(P02)), 0)
        End Get
    End Property

    Public Property Name As String

    Public Property Items As List(Of BeamInfor)
    Public Property EtabsFrameNames As New List(Of String)
    Property BA As Double
    Property B1A As Double
    Property BB As Double
    Property Thick As Double
    Property B1B As Double
    Property G1 As BeamInfor
    Property G2 As BeamInfor

    Public CurveVK As Curve

    Public Const AppName = "MIVELIA.MBD"
    Public Const XName = "MIVELIA.MBD.BEA"
    Public Const XMIA = "MIVELIA.MBD.BEA.MIA"
    Public Const XNameHatch = "MIVELIA.MBD.HAT"
    Public Const XNameGrid = "MIVELIA.MBD.GRI"
    Public Const XLT = "MIVELIA.MBD.LT"
    Public Const XST = "MIVELIA.MBD.ST"
    Public Const XMB = "MIVELIA.MBD.MB"

    Public Const XMB0 = "MIVELIA.MBD.MB0"

    Public Line As Line
    Public Curve As Curve
    Public CLeft As Curve
    Public CRight As Curve
    Public B As Double = 0
    Public H As Double = 0
    Public L As Double = 0
    Public Dx As String = ""
    Public BList As String = ""
    Public HList As String = ""
    Public LList As String = ""
    Public BHx As String = ""
    Public BHy As String = ""
    Public isCount As Boolean = False
    Public Left As Double = 0
    Public Bottom As Double = 0
    Public Position As Point3d = Point3d.Origin
    Public P1 As Point3d = Point3d.Origin
    Public P2 As Point3d = Point3d.Origin
    Public P01 As Point3d = Point3d.Origin
    Public P02 As Point3d = Point3d.Origin
    Public ObjectId As ObjectId = ObjectId.Null
    Public Count As Integer = 1
    ''' <summary>
    ''' CLX and CLY are filled only by ReadColumn, from the X and Y section lists.
    ''' </summary>
    Public CLX As BeamInfor = Nothing
    Public CLY As BeamInfor = Nothing
    Public BMS As New List(Of BeamInfor)
    Public RDS As New List(Of RotatedDimension)
    Public RD As RotatedDimension = Nothing
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Entry 0 of an extended data buffer is the application name, so the fields start at index 1.
    ''' Each field is read only when the buffer is long enough for it, and a failed TryParse sets
    ''' its target to 0.
    ''' </summary>
    Public Sub New(cv As Curve)
        Curve = cv
        Dim rb As ResultBuffer = cv.GetXDataForApplication(XName)
        If rb IsNot Nothing Then
            Dim args As TypedValue() = rb.AsArray
            If args.Length > 1 Then Name = args(1).Value.ToString
            If args.Length > 6 Then Position = args(6).Value
            If args.Length > 7 Then Double.TryParse(args(7).Value.ToString, Thick)
            If args.Length > 5 Then
                Double.TryParse(args(2).Value.ToString, B)
                Double.TryParse(args(3).Value.ToString, H)
                Double.TryParse(args(4).Value.ToString, Left)
                ' Left and Dx come from the same entry: Left as a number and Dx as raw text, so
                ' GetDx can still tell when the value is empty.
                Dx = args(4).Value.ToString
                Double.TryParse(args(5).Value.ToString, Bottom)
            End If
            Dim cc = cv.Coordinates
            If cc.Count > 3 Then
            End If
        End If
        Count = 1
    End Sub
    ''' <summary>
    ''' With no Dx text the offset defaults to half the width, so B 220 gives 110, the middle of the
    ''' section.
    ''' </summary>
    Public Function GetDx() As Double
        Dim toado As Double = 0
        If Dx = "" Then
            toado = 0.5 * B
        Else
            toado = ToDouble(Dx, 0)
        End If
        Return toado
    End Function

    ''' <summary>
    ''' Joins the name with the X or Y section text chosen by isX. For example, name D1 with BHy
    ''' 220x400 and isX False gives D1?-(220x400).
    ''' </summary>
    Public Function GetTXT(isX As Boolean) As String
        Return Name + "?" + GetBxH(isX, "-")
    End Function


    Public Function GetBxH(Optional splitter As String = "-") As String
        Return splitter + "(" + B.ToString + "x" + H.ToString + ")"
    End Function
    Public Function GetBxH(isX As Boolean, Optional splitter As String = "-") As String
        Return splitter + "(" + If(isX, BHx, BHy) + ")"
    End Function
    Public Function GetTXT() As String
        ' The ? marker is added only when the trimmed name equals the trimmed prefix text in
        ' taodamwpf.tbTienTo.
        If Name.Trim = MyCommands.taodamwpf.tbTienTo.Text.Trim Then
            Return Name + "?" + "-(" + B.ToString + "x" + H.ToString + ")"
        Else
            Return Name + "-(" + B.ToString + "x" + H.ToString + ")"
        End If
    End Function
    Public Shared Function ReadColumn(name As String, b0 As String, h0 As String, Optional Dx As String = "") As BeamInfor
        Dim result = New BeamInfor
        result.BHx = b0
        result.BHy = h0
        result.Dx = Dx
        result.Name = name
        Dim uu1 As String = MyCommands.taodamwpf.tbChieuDaySan.Text
        result.Thick = CDouble(uu1, 0)
        ' The first value of each list becomes B and the last becomes H, and Dx is half the first.
        ' An empty list gives 0 for all of them through FirstOrDefault and LastOrDefault, and a
        ' single value gives B equal to H.
        Dim lx As List(Of Double) = SplitToDouble(result.BHx), ly As List(Of Double) = SplitToDouble(result.BHy)
        With result
            .CLX = New BeamInfor With {
                    .Name = result.Name,
                    .B = lx.FirstOrDefault,
                    .Dx = (0.5 * lx.FirstOrDefault).ToString,
                    .H = lx.LastOrDefault,
                    .Thick = result.Thick
                 }
            .CLY = New BeamInfor With {
                    .Name = result.Name,
                    .B = ly.FirstOrDefault,
                    .Dx = (0.5 * ly.FirstOrDefault).ToString,
                    .H = ly.LastOrDefault,
                    .Thick = result.Thick
                 }
        End With


        Return result
    End Function

    Public Sub SaveTo(ent As Entity)
        ' Values are written as Name, B, H, Dx, Bottom, Position, Thick, which is the order
        ' ReadFrom and the Curve constructor expect from index 1 on.
        ent.AddXdata(XName, Name, B, H, Dx, Bottom, Position, Thick)

    End Sub
    ''' <summary>
    ''' Ten (bxh)
    ''' </summary>
    ''' <returns></returns>
    Public Function FullName() As String

        ' No decimals are shown, so name D2 with B 220.4 and H 400 gives D2 (220x400).
        Return Name & " (" & B.ToString("0") & "x" & H.ToString("0") & ")"

    End Function

    Public Shared Function ReadFrom(d As DBObject) As BeamInfor
        Dim rb As ResultBuffer = d.GetXDataForApplication(XName)
        Dim ddd As RotatedDimension = Nothing
        If rb IsNot Nothing Then
            Dim args As TypedValue() = rb.AsArray
            ' At least 7 entries are needed, the application name plus Name through Position.
            ' Otherwise, or when there is no XName data, an empty BeamInfor is returned rather
            ' than Nothing.
            If args.Length >= 7 Then
                Dim result As New BeamInfor
                result.Name = args(1).Value.ToString
                result.B = ToDouble(args(2).Value.ToString, 0)
                result.H = ToDouble(args(3).Value.ToString, 0)
                result.Dx = args(4).Value.ToString
                result.Bottom = ToDouble(args(5).Value.ToString, 0)

                result.Position = args(6).Value
                If args.Length >= 8 Then
                    result.Thick = ToDouble(args(7).Value.ToString, 0)
                End If
                ' Geometry is rebuilt only for a RotatedDimension. Any other object returns with
                ' its data fields set but no curves and no ObjectId.
                ddd = TryCast(d, RotatedDimension)
                If ddd IsNot Nothing Then
                    result.RDS.Add(ddd)
                    result.RD = ddd
                    result.P01 = BeamInforExtensions.GetUpperLeft(ddd.XLine1Point, ddd.XLine2Point)
                    result.P02 = BeamInforExtensions.GetLowerRight(ddd.XLine1Point, ddd.XLine2Point)
                    result.P1 = result.P01
                    result.P2 = result.P02

                    result.Curve = New Line(result.P1, result.P2)
                    result.Line = New Line(result.P1, result.P2)
                    ' The side vector is P1 to P2 turned 90° counter-clockwise, so a horizontal
                    ' beam running left to right gives (0,1). For a vertical beam GetUpperLeft
                    ' puts the lower end first, so the turn gives (-1,0), and the flip makes it
                    ' (1,0).
                    Dim v0 As Vector3d = result.P1.GetVectorTo(result.P2)
                    Dim v As Vector3d = v0.RotateBy(Math.PI / 2, Vector3d.ZAxis)
                    Dim v90 As Vector3d = v.GetNormal

                    If v90.Y.Eq(0, 0.00001) AndAlso v90.X.Eq(-1, 0.00001) Then
                        Princ(" v90=" & v90.ToString & " at p01/p02=" & result.P01.ToXY(result.P02), "")
                        v90 = -v90
                    End If
                    ' Moves the reference points by 0.5·B minus Dx along the side vector. With B
                    ' 200 and Dx 50 the shift is 100 - 50 = 50. Line keeps the unshifted dimension
                    ' points.
                    result.P1 += v90 * (0.5 * result.B - result.Dx.ToDouble(0))
                    result.P2 += v90 * (0.5 * result.B - result.Dx.ToDouble(0))

                    result.Curve.TransformBy(Matrix3d.Displacement(v90 * (0.5 * result.B - result.Dx.ToDouble(0))))
                    ' The edge curves are copies of the shifted centre curve, offset by half the
                    ' width: CLeft toward the side vector in color 1, and CRight the opposite way
                    ' in color 2.
                    result.CLeft = TryCast(result.Curve.Clone, Curve)
                    result.CLeft.TransformBy(Matrix3d.Displacement(v90 * 0.5 * result.B))
                    result.CLeft.ColorIndex = 1
                    result.CRight = TryCast(result.Curve.Clone, Curve)
                    result.CRight.TransformBy(Matrix3d.Displacement(-v90 * 0.5 * result.B))
                    result.CRight.ColorIndex = 2
                    result.ObjectId = d.ObjectId
                End If

                Return result
            End If
        End If

        Return New BeamInfor
    End Function

End Class

Public Module BeamInforExtensions
    ''' <summary>
    ''' True when p1 is the point GetUpperLeft picks, within 1e-5 in plan.
    ''' </summary>
    Public Function IsUpperLeftOf(p1 As Point3d, p2 As Point3d) As Boolean
        Return p1.Dist2d(GetUpperLeft(p1, p2)) < 0.00001
    End Function
    <System.Runtime.CompilerServices.Extension>
    Public Function GetUpperLeft(p1 As Point3d, p2 As Point3d) As Point3d
        ' Picks the point with the smaller X. When the X values agree within 1e-5, p1 is picked
        ' only if its Y is lower by more than 0.001, otherwise p2, so (0,10) and (0,5) give (0,5).
        Return If(p1.X < p2.X - 0.00001, p1, If(p1.X.Eq(p2.X, 0.00001), If(p1.Y < p2.Y - 0.001, p1, p2), p2))
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function GetLowerRight(p1 As Point3d, p2 As Point3d) As Point3d

        ' Hands the chosen first point and both inputs to Coords.Far to get the other end.
        Return Coords.Far(GetUpperLeft(p1, p2), p1, p2)
    End Function
End Module
End Namespace

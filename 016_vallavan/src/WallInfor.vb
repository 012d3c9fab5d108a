' WallInfor describes one wall segment read from an AutoCAD entity that carries XData under the
' XName application. It holds the section size (B, H, Dx, D1, D2) and the axis geometry. ReadFrom
' passes the object to the XData-reading constructor first, then calls UpdateFrom, so B and Dx are
' already set when the shifted axis and its left and right edge curves are built. The rectangle
' methods offset that axis by half of B on each side, and GetRec can end the outline at the
' neighbouring walls V1 and V2. SaveTo writes the fields back in the same order that the
' constructor reads them.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.Mat_Bang_Dam
Imports vallavan.Mat_Bang_Tuong

Public Class WallInfor
    Public Const SOLID As String = "vallaVan.MBT.WallInfor.3DSOLID"
    Public Const Line3d As String = "vallaVan.MBT.WallInfor.3DLINE"

    Public Const XFIL As String = "vallaVan.MBT.BEA.FIL"

    Public Property PropFrame As String
    Public Property Label As String
    Public ReadOnly Property BxH() As String
        Get
            ' Each size is rounded to a whole number first, so B=199.6 and H=3000 give "200x3000".
            Return Math.Round(B).ToString + "x" + Math.Round(H).ToString()
        End Get
    End Property
    Public Property RealLength As Double
    Public ReadOnly Property Length() As Double
        Get
            ' Uses the real curve length when a Curve exists and otherwise the 2D distance between
            ' the unshifted ends P01 and P02, rounded to whole units.
            If Not Curve Is Nothing Then
                Return Math.Round(Curves.Length(Curve), 0)
            Else
                Return Math.Round(P01.Dist2d(P02), 0)
            End If
        End Get
    End Property
    Public Property Name As String

    Public Const AppName = "vallaVan.MBT"
    Public Const Door As String = "vallaVan.MBT.Door"
    Public Const Window As String = "vallaVan.MBT.Window"
    Public Const XName = "vallaVan.MBT.BEA"
    Public Const XMIA = XName & ".MIA"
    Public Const XNameHatch = "vallaVan.MBT.HAT"
    Public Const XNameGrid = "vallaVan.MBT.GRI"
    Public Const XLT = "vallaVan.MBT.LT"
    Public Const XST = "vallaVan.MBT.ST"
    Public Const XMB = "vallaVan.MBT.MB"
    Public Const XMB0 = "vallaVan.MBT.MB0"
    Public Property Prefix As String = ""

    Public Property Items As List(Of WallInfor)
    Public Property BA As Double
    Public Property B1A As Double
    Public Property BB As Double
    Public Property Thick As Double
    Public Property D1 As Double
    Public Property D2 As Double
    Public Property B1B As Double
    Public Property G1 As WallInfor
    Public Property G2 As WallInfor
    Public Property V1 As WallInfor
    Public Property V2 As WallInfor
    Public Property Rec1 As Region
    Public Property Rec2 As Region
    Public Property Rec As Region

    Public CurveVK As Curve

    Public Overloads Function GetRectangle() As Polyline
        If Not Curve Is Nothing Then
            ' The polyline spans 0.5*B on each side of the curve, so its width equals B; it
            ' returns Nothing when there is no Curve.
            Return RecOffset(Curve, 0.5 * B, 0.5 * B)
        End If
        Return Nothing
    End Function
    Public Overloads Function GetRec2() As Polyline
        ' Both ends are pushed out by 2*B along the axis before offsetting, so B=200 gives 400
        ' extra at each end.
        Dim v = P1.GetVectorTo(P2).GetNormal()
        Return RecOffset(P1 - v * 2 * B, P2 + v * 2 * B, 0.5 * B, 0.5 * B)
    End Function
    Public Overloads Function GetRec() As Polyline
        Dim v = P1.GetVectorTo(P2).GetNormal()
        Dim p01 = P1 - v * 2 * B

        ' When a neighbour V1 is set, the start becomes the point that Coords.Intersect1 returns
        ' for V1's P1-P2 and this wall's P1-P2, in place of the 2*B extension.
        If Not Me.V1 Is Nothing Then
            p01 = Coords.Intersect1(V1.P1, V1.P2, P1, P2)
        End If
        Dim p02 = P2 + v * 2 * B
        If Not Me.V2 Is Nothing Then
            p02 = Coords.Intersect1(V2.P1, V2.P2, P1, P2)
        End If
        Return RecOffset(p01, p02, 0.5 * B, 0.5 * B)
    End Function
    Sub New()
    End Sub
    Public Function IsConnected(other As WallInfor) As Boolean
        ' With B=200 and other.B=100 the tolerance is 150, and the walls count as connected if any
        ' end of either wall lies within it of the other's Curve. Both walls need P01, P02 and
        ' Curve set, as UpdateFrom does.
        Dim tol = 0.5 * (Me.B + other.B)

        Dim dist1 = P01.DistanceTo(other.Curve)
        Dim dist2 = P02.DistanceTo(other.Curve)
        Dim dist3 = other.P01.DistanceTo(Me.Curve)
        Dim dist4 = other.P02.DistanceTo(Me.Curve)
        IsConnected = Maths.Min(dist1, dist2, dist3, dist4) < tol
    End Function
    Friend Property ID As Integer = 0
    Public Property Boundary As Curve
    Public Property BoundaryPTS As New List(Of Point3d)

    Public Property MainLine As Curve
    Public Property C1 As ColumnInfor
    Public Property C2 As ColumnInfor

    Public Property I1 As IntersectInform
    Public Property I2 As IntersectInform

    Public Property V1s As List(Of WallInfor)
    Public Property V2s As List(Of WallInfor)

    Public Line As Line
    Public Curve As Curve
    Public CLeft As Curve
    Public CRight As Curve
    Public StartCol As ColumnInfor
    Public EndCol As ColumnInfor
    Public B As Double = 0
    Public H As Double = 0
    Public L As Double = 0
    Public Dx As Double = 0
    Public BList As String = ""
    Public HList As String = ""
    Public LList As String = ""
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
    Public BMS As New List(Of WallInfor)
    Public RDS As New List(Of RotatedDimension)
    Public RD As RotatedDimension = Nothing

    Public Function InsEq(other As WallInfor) As Boolean
        ' Compares the intersection types at the two ends without regard to direction, and a
        ' missing end counts as an empty string, so ends (T, L) match ends (L, T).
        Dim l1 = If(Me.I1 Is Nothing, "", Me.I1.IntersectType.ToString)
        Dim r1 = If(Me.I2 Is Nothing, "", Me.I2.IntersectType.ToString)
        Dim l2 = If(other.I1 Is Nothing, "", other.I1.IntersectType.ToString)
        Dim r2 = If(other.I2 Is Nothing, "", other.I2.IntersectType.ToString)

        Return (l1.Eq(l2) AndAlso r1.Eq(r2)) OrElse (l1.Eq(r2) AndAlso r1.Eq(l2))

    End Function
    Public Sub SaveTo(ent As Entity)
        ' The constructor expects these values back at index 1 (Name), 2 (B), 3 (H), 4 (Dx), 5
        ' (Bottom), 6 (Position), 7 (Thick), 8 (D1), 9 (D2) and 10 (Prefix), so the order must
        ' match in both places.
        AddXdata(ent, XName, Name, B, H, Dx, Bottom, Position, Thick, D1, D2, Prefix)
    End Sub
    Public Sub New(cv As DBObject)
        Curve = TryCast(cv, Curve)
        ' Each field is read only if the record is long enough, so a shorter record leaves the
        ' later fields at their defaults. Double.TryParse writes 0 on text that is not numeric, so
        ' Thick, D1 and D2 become 0 in that case.
        Dim rbXdata As ResultBuffer = cv.GetXDataForApplication(XName)
        If rbXdata IsNot Nothing Then
            Dim xdatas = rbXdata.AsArray()
            If xdatas.Length > 1 Then
                Name = xdatas(1).Value.ToString
            End If
            If xdatas.Length > 6 Then
                Position = xdatas(6).Value
            End If
            If xdatas.Length > 7 Then
                Dim s = xdatas(7).Value.ToString
                Dim d As Double = Thick
                Double.TryParse(s, d)
                Thick = d
            End If
            If xdatas.Length > 8 Then
                Dim s = xdatas(8).Value.ToString
                Dim d As Double = D1
                Double.TryParse(s, d)
                D1 = d
            End If
            If xdatas.Length > 9 Then
                Dim s = xdatas(9).Value.ToString
                Dim d As Double = D2
                Double.TryParse(s, d)
                D2 = d
            End If
            If xdatas.Length > 10 Then
                Prefix = xdatas(10).Value.ToString
            End If
            ' An empty or absent prefix falls back to the default wall prefix, but only when the
            ' object has XData.
            If String.IsNullOrEmpty(Prefix) Then
                Prefix = GetPrefix(ItemSegmentType.Wall)
            End If
            ' B, H, Left and Bottom are read only when at least six entries exist. Index 4 feeds
            ' both Dx and Left.
            If xdatas.Length > 5 Then
                Double.TryParse(xdatas(2).Value.ToString, B)
                Double.TryParse(xdatas(3).Value.ToString, H)
                Dx = xdatas(4).Value.ToString
                Double.TryParse(xdatas(4).Value.ToString, Left)
                Double.TryParse(xdatas(5).Value.ToString, Bottom)

            End If
        End If
        Count = 1
    End Sub

    Public Function GetTXT() As String
        Return Name & "?" & GetBxH("-")

    End Function
    Public Function GetBxH(Optional splitter As String = "-") As String
        ' B=200 and H=3000 give "-(200x3000)", so GetTXT for "W1" gives "W1?-(200x3000)".
        Return splitter & "(" & B.ToString & "x" & H.ToString & ")"
    End Function
    Public Shared Function ReadColumn(name As String, b0 As String, h0 As String, Optional Dx As String = "") As WallInfor
        Dim infor = New WallInfor()
        ' A b0 or h0 that is not numeric gives 0.
        infor.B = CDouble(b0, 0)
        infor.H = CDouble(h0, 0)
        ' Dx defaults to half of b0, so "250" gives 125. Then 0.5*B - Dx is zero and UpdateFrom
        ' leaves the axis on the input points.
        infor.Dx = If(String.IsNullOrEmpty(Dx), (0.5 * CDouble(b0, 0)).ToString("0.##"), Dx)
        infor.Name = name
        Return infor
    End Function
    Public Function BHD1D2() As String
        ' D2 is appended only when it exceeds 1 and D2.Eq(D1, 0.1) is false. B=200, H=3000, D1=12
        ' and D2=0 give "200x3000x12".
        Return B.ToString("0") & "x" & H.ToString("0") & "x" & D1.ToString("0.#") & If(D2 > 1 AndAlso Not D2.Eq(D1, 0.1), "x" & D2.ToString("0.#"), "")
    End Function
    Public Function FullName() As String
        Return Name & " (" & B.ToString("0") & "x" & H.ToString("0") & ")"
    End Function
    Public Shared Function ReadFrom(d As DBObject) As WallInfor
        Dim ls = d.GetXDataForApplication(XName)
        If Not ls Is Nothing Then
            ' Only objects with XName XData get geometry; any other object yields an empty
            ' WallInfor.
            Dim w = New WallInfor(d) With {.ObjectId = d.ObjectId}
            Dim r = TryCast(d, RotatedDimension)
            If Not r Is Nothing Then
                w.RDS.Add(r)
                w.RD = r
                w.UpdateFrom(r.XLine1Point, r.XLine2Point)
            Else
                Dim c = TryCast(d, Curve)
                If Not c Is Nothing Then
                    Dim isRec = False
                    ' A closed outline, or one whose ends lie within 1 unit, is exploded and its
                    ' lines longer than 1 are sorted by length. With exactly four lines, the
                    ' midpoints of the two shortest sides become the axis ends, so a rectangle's
                    ' axis runs along its long direction. Errors from Explode fall back to the
                    ' curve's start and end points.
                    If c.Closed OrElse c.StartPoint.DistanceTo(c.EndPoint) < 1 Then
                        Try
                            Dim ls4 = c.Explode.ToList(Of Line)().Where(Function(x) x.Length > 1.0).OrderBy(Function(f) f.Length).ToList()
                            If ls4.Count = 4 Then
                                Dim l1 = Curves.MidPoint(ls4(0))
                                Dim l2 = Curves.MidPoint(ls4(1))
                                w.UpdateFrom(l1, l2)
                                isRec = True
                            End If
                        Catch
                        End Try
                    End If
                    If Not isRec Then
                        w.UpdateFrom(c.StartPoint, c.EndPoint)
                    End If
                End If
            End If
            Return w
        End If
        Return New WallInfor()
    End Function
    Public Sub UpdateFrom(XLine1Point As Point3d, XLine2Point As Point3d)
        ' GetUpperLeft and GetLowerRight fix the order of the two input points. P01, P02 and Line
        ' keep the unshifted points, while P1, P2 and Curve are moved.
        P01 = XLine1Point.GetUpperLeft(XLine2Point)
        P02 = XLine1Point.GetLowerRight(XLine2Point)
        P1 = P01
        P2 = P02

        Curve = New Line(P1, P2)
        Me.Line = New Line(P1, P2)

        ' The normal is the axis direction turned 90° counterclockwise about Z. Everything moves
        ' along it by 0.5*B - Dx, so B=200 with Dx=0 shifts the axis by 100.
        Dim rotated As Vector3d = P1.GetVectorTo(P2).RotateBy(Math.PI / 2, Vector3d.ZAxis)
        Dim nmVector As Vector3d = rotated.GetNormal
        P1 += nmVector * (0.5 * B - Dx)
        P2 += nmVector * (0.5 * B - Dx)
        Curve.TransformBy(Matrix3d.Displacement(nmVector * (0.5 * B - Dx)))
        CLeft = TryCast(Curve.Clone, Curve)
        ' The edges lie half of B on either side of the shifted axis: CLeft is colour index 1
        ' (red) and CRight is colour index 2 (yellow).
        CLeft.TransformBy(Matrix3d.Displacement(nmVector * 0.5 * B))
        CLeft.ColorIndex = 1

        CRight = TryCast(Curve.Clone, Curve)
        CRight.TransformBy(Matrix3d.Displacement(-nmVector * 0.5 * B))
        CRight.ColorIndex = 2
    End Sub
    Public Function Clone() As WallInfor
        Dim w = New WallInfor()
        ' The clone copies Line, the size fields and the naming fields, and recomputes P01 and P02
        ' from Line. Curve, P1, P2, Thick, D1 and D2 keep their defaults.
        If Not Line Is Nothing Then
            w.Line = TryCast(Line.Clone, Line)
            w.P01 = Line.StartPoint.GetUpperLeft(Line.EndPoint)
            w.P02 = Line.StartPoint.GetLowerRight(Line.EndPoint)
        End If


        w.Name = Name
        w.Prefix = Prefix
        w.Dx = Dx
        w.B = B
        w.H = H
        w.L = L
        w.BList = BList
        w.HList = HList
        w.LList = LList
        w.ObjectId = ObjectId
        Return w
    End Function
    Public Function Eq(beam As WallInfor, Optional tol As Double = 1.0) As Boolean
        ' Only the section sizes are compared, each within tol (default 1.0); names and geometry
        ' are ignored.
        Return H.Eq(beam.H, tol) AndAlso
            B.Eq(beam.B, tol) AndAlso
            D1.Eq(beam.D1, tol) AndAlso
            D2.Eq(beam.D2, tol)
    End Function
End Class

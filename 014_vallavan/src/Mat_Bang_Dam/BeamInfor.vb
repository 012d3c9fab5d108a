' BeamInfor holds one beam or column section: name, width B, height H, offset Dx, bottom level and
' insertion point, plus geometry derived from them. The values travel through extended data under
' the XName application. SaveTo writes them in a fixed order through Xdatas.AddXdata, and the
' curve constructor and ReadFrom read them back by position, from index 1 (name) to index 6
' (position). ReadFrom also rebuilds the beam axis and both edge curves from a rotated dimension.
' ReadColumn builds a column whose X and Y sections are kept in CLX and CLY.
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.GraphicsInterface
Imports Autodesk.AutoCAD.Runtime
Namespace Mat_Bang_Dam
    Public Class BeamInfor
#Region "Xdata"
        Public Const XFIL = "MIVELIA.MBD.BEA.FIL"
        Public Property PropFrame As String
        Public Property Label As String

        ''' <summary>
        ''' Math.Round uses its default banker's rounding, so B=220.5 gives "220" and B=221.5 gives
        ''' "222".
        ''' </summary>
        Public ReadOnly Property BxH As String
            Get
                Return Math.Round(B).ToString() + "x" + Math.Round(H).ToString()
            End Get
        End Property
        ''' <summary>
        ''' Uses the stored curve's length when Curve is set, otherwise the distance from P01 to
        ''' P02, rounded to a whole number.
        ''' </summary>
        Public ReadOnly Property Length As Double
            Get
                Return Math.Round(If(Curve IsNot Nothing, Curves.Length(Curve), P01.Dist2d(P02)))
            End Get
        End Property

#End Region
        Public Const Layer = "LA.BT"
        Public Const AppName As String = "MIVELIA.MBD"
        Public Const XName As String = "MIVELIA.MBD.BEA"
        Public Const XMIA As String = "MIVELIA.MBD.BEA.MIA"
        Public Const XNameHatch As String = "MIVELIA.MBD.HAT"
        Public Const XNameGrid As String = "MIVELIA.MBD.GRI"

        Public Const XLT = "MIVELIA.MBD.LT"
        Public Const XST = "MIVELIA.MBD.ST"
        Public Const XMB = "MIVELIA.MBD.MB"
        Public Property Name As String


        Public Property Items As List(Of BeamInfor)

        Public Property BA As Double

        Public Property B1A As Double

        Public Property BB As Double

        Public Property B1B As Double

        Public Property G1 As BeamInfor


        Public Property G2 As BeamInfor

        Public Line As Line
        Public Curve As Curve
        Public CurveVK As Curve
        Public CLeft As Curve
        Public CRight As Curve
        Public B As Double = 0
        Public H As Double = 0
        Public L As Double = 0
        ''' <summary>
        ''' Kept as text so an empty value can mean "not given"; GetDx then falls back to half the
        ''' width.
        ''' </summary>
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
        ''' Filled only by ReadColumn, with the column's section along X and along Y.
        ''' </summary>
        Public CLX As BeamInfor = Nothing
        Public CLY As BeamInfor = Nothing
        ''' <summary>
        ''' ReadFrom adds the source dimension here and also keeps it in RD.
        ''' </summary>
        Public BMS As List(Of BeamInfor) = New List(Of BeamInfor)
        Public RDS As List(Of RotatedDimension) = New List(Of RotatedDimension)
        Public RD As RotatedDimension = Nothing
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Each field is set only when the XName buffer is long enough, so a curve without that
        ''' data gives a beam with only Curve set and Name left Nothing. A value that fails TryParse
        ''' leaves B, H, Left or Bottom at 0.
        ''' </summary>
        Public Sub New(cv As Curve)
            Curve = cv
            Dim rb = cv.GetXDataForApplication(XName)
            If (rb IsNot Nothing) Then
                Dim tvs = rb.AsArray()
                If (tvs.Length > 1) Then
                    Name = tvs(1).Value.ToString()
                End If
                If (tvs.Length > 6) Then
                    ' Position needs seven entries, because index 6 is the point that SaveTo
                    ' writes last.
                    Position = tvs(6).Value
                End If
                If (tvs.Length > 5) Then
                    Double.TryParse(tvs(2).Value.ToString(), B)
                    Double.TryParse(tvs(3).Value.ToString(), H)
                    ' Entry 4 is read into Left and Dx here.
                    Double.TryParse(tvs(4).Value.ToString(), Left)
                    Dx = tvs(4).Value.ToString()
                    Double.TryParse(tvs(5).Value.ToString(), Bottom)
                End If
                Dim pts = Curves.Coordinates(cv)
                If (pts.Count > 3) Then

                End If
            End If

            Count = 1

        End Sub
        ''' <summary>
        ''' Example: with Dx empty and B=220 the result is 110; with Dx "80" it is 80 whatever B is.
        ''' </summary>
        Public Function GetDx() As Double
            Return If(Dx = "", 0.5 * B, Maths.ToDouble(Dx, 0))
        End Function
        Public Function GetTXT(isX As Boolean) As String
            Return Name + "?" + Me.GetBxH(isX)
        End Function
        Public Function GetBxH(Optional splitter As String = "-") As String
            Return splitter & "(" & B.ToString() & "x" & H.ToString() & ")"
        End Function
        Public Function GetBxH(isX As Boolean, Optional splitter As String = "-") As String
            ' Uses the raw BHx or BHy text, so BHx "220x300" with the default splitter gives
            ' "-(220x300)".
            Return splitter & "(" & If(isX, Me.BHx, Me.BHy) & ")"
        End Function
        Public Function GetTXT() As String
            ' Adds "?" after the name only when the trimmed name equals the trimmed text of
            ' tbTienTo on MyCommands.taodamwpf. With Name "D1", B=220, H=300 and no match, the
            ' result is "D1-(220x300)". Name must not be Nothing here.
            Return If(Name.Trim = MyCommands.taodamwpf.tbTienTo.Text.Trim, Name + "?" + "-(" & B.ToString() & "x" & H.ToString() & ")", Name + "-(" & B.ToString() & "x" & H.ToString() & ")")
        End Function
        Public Shared Function ReadColumn(name As String, b0 As String, h0 As String, Optional Dx As String = "") As BeamInfor
            Dim c = New BeamInfor() With {
                    .BHx = b0,
                    .BHy = h0,
                    .Dx = Dx,
                    .Name = name
                }

            ' The first number of each list is used as the width and the last as the height; an
            ' empty list gives 0 for both and Dx "0".
            Dim listdx = c.BHx.SplitToDouble()
            Dim listdy = c.BHy.SplitToDouble()
            ' Example: if BHx splits into 220 and 400, CLX gets B=220, H=400 and Dx "110", which
            ' puts its reference line at the centre.
            c.CLX = New BeamInfor() With {.Name = c.Name, .B = listdx.FirstOrDefault, .Dx = (1 / 2 * listdx.FirstOrDefault).ToString(), .H = listdx.LastOrDefault}
            c.CLY = New BeamInfor() With {.Name = c.Name, .B = listdy.FirstOrDefault, .Dx = (1 / 2 * listdy.FirstOrDefault).ToString(), .H = listdy.LastOrDefault}

            Return c
        End Function
        Public Sub SaveTo(ent As Entity)
            ' The argument order fixes the read-back positions: Name at 1, B at 2, H at 3, Dx at
            ' 4, Bottom at 5 and Position at 6, after the application name at 0. The entity must
            ' be open for write.
            Xdatas.AddXdata(ent, XName, Name, B, H, Dx, Bottom, Position)
        End Sub
        Public Function FullName() As String
            ' The "0" format rounds to whole units, so B=220.4 prints as "220".
            Return Name + " (" + B.ToString("0") + "x" + H.ToString("0") + ")"
        End Function
        ''' <summary>
        ''' Returns an empty BeamInfor when the object has no XName data or has fewer than seven
        ''' entries. An object that is not a rotated dimension gets only the xdata fields. For a
        ''' rotated dimension, its two extension-line points become P01 and P02, and the beam
        ''' geometry is derived from them.
        ''' </summary>
        Public Shared Function ReadFrom(ByVal d As DBObject) As BeamInfor
            Dim rb = d.GetXDataForApplication(XName)
            Dim rd As RotatedDimension = Nothing
            If (rb IsNot Nothing) Then
                Dim tvs = rb.AsArray()
                If (tvs.Length < 7) Then : Return New BeamInfor() : End If
                Dim c = New BeamInfor() With {
                    .Name = tvs(1).Value.ToString(),
                    .B = Maths.ToDouble(tvs(2).Value.ToString(), 0),
                    .H = Maths.ToDouble(tvs(3).Value.ToString(), 0),
                    .Dx = tvs(4).Value.ToString,
                    .Bottom = Maths.ToDouble(tvs(5).Value.ToString(), 0),
                    .Position = tvs(6).Value
                }

                rd = TryCast(d, RotatedDimension)
                If rd IsNot Nothing Then
                    c.RDS.Add(rd)
                    c.RD = rd
                    c.P01 = rd.XLine1Point.GetUpperLeft(rd.XLine2Point)
                    c.P02 = rd.XLine1Point.GetLowerRight(rd.XLine2Point)
                    c.P1 = c.P01
                    c.P2 = c.P02
                    c.Curve = New Line(c.P1, c.P2)
                    c.Line = New Line(c.P1, c.P2)
                    Dim tpm = c.P1.GetVectorTo(c.P2)
                    ' vt is the unit normal made by turning the P1-to-P2 direction 90 degrees
                    ' counterclockwise about Z.
                    Dim vt = tpm.RotateBy(Math.PI / 2, Vector3d.ZAxis).GetNormal

                    ' When that normal points along -X, which happens when the axis runs toward
                    ' +Y, it is reversed, so a vertical axis is offset toward +X. Princ reports
                    ' this case.
                    If Maths.Eq(vt.Y, 0, 0.00001) AndAlso Maths.Eq(vt.X, -1, 0.00001) Then
                        EDs.Princ(" v90=" & vt.ToString & " at p01/p02=" & c.P01.ToXY(c.P02), "")
                        vt = -vt
                    End If
                    ' Moves the axis off the dimension line by B/2 - Dx along vt. Example: with
                    ' B=300, Dx "100" shifts it 50 and Dx "150" shifts it 0. P1, P2 and Curve get
                    ' the same shift, while Line keeps the unshifted points.
                    c.P1 += vt * (1 / 2 * c.B - Maths.ToDouble(c.Dx, 0))
                    c.P2 += vt * (1 / 2 * c.B - Maths.ToDouble(c.Dx, 0))
                    c.Curve.TransformBy(Matrix3d.Displacement(vt * (1 / 2 * c.B - Maths.ToDouble(c.Dx, 0))))
                    ' CLeft and CRight are copies of the shifted axis moved B/2 to each side along
                    ' vt, giving the two beam edges; with B=300 each edge is 150 from the axis.
                    c.CLeft = TryCast(c.Curve.Clone(), Autodesk.AutoCAD.DatabaseServices.Curve)
                    c.CLeft.TransformBy(Matrix3d.Displacement(vt * (1 / 2) * c.B))
                    c.CLeft.ColorIndex = 1
                    c.CRight = TryCast(c.Curve.Clone(), Autodesk.AutoCAD.DatabaseServices.Curve)
                    c.CRight.TransformBy(Matrix3d.Displacement(-vt * (1 / 2) * c.B))
                    c.CRight.ColorIndex = 2
                    ' ObjectId is set only for objects read as dimensions.
                    c.ObjectId = d.ObjectId
                End If
                Return c
            End If
            Return New BeamInfor()
        End Function
    End Class
End Namespace

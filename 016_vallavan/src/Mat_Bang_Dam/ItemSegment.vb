' Holds one plan element with its size, elevation and end points, and moves it to and from xdata
' on an entity under the XName application. SaveTo writes a fixed-order list of values, and
' ReadFrom reads it back by position. ReadFrom and UpdateFrom then derive the axis points, length
' and side curves from the element's curve. The shared Layers table maps each ItemSegmentType to a
' layer name.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Tuong

Namespace Mat_Bang_Dam
'''
''' Khai báo thông tin phûn hoûħ
'''
Public Class ItemSegment
    Public Const XName As String = "sxCAD.ItemSegment"
    ''' <summary>
    ''' Loaéġ ðôġng, moġi thanh dem bên tren he có the nhá»ı hõn
    ''' </summary>
    Public Property ItemSegmentType As ItemSegmentType
    Public Property B As Double
    Public Property H As Double
    Public Property L As Double
    Public Property T As Double
    Public Property P01 As Point3d
    Public Property P02 As Point3d
    ''' <summary>
    ''' C25
    ''' </summary>
    Public Property Material As String
    ''' <summary>
    ''' VD: CK, DC, DCh
    ''' </summary>
    Public Property Prefix As String
    Public Property Name As String
    ''' <summary>
    ''' Floor and SanBT share the same layer, so a layer name alone does not identify a type.
    ''' </summary>
    Public Shared Layers As New Dictionary(Of ItemSegmentType, String) From {
        {ItemSegmentType.Wall, LA_TUONG},
        {ItemSegmentType.Door, LA_CUADI},
        {ItemSegmentType.Window, LA_CUASO},
        {ItemSegmentType.Column, LA_COT},
        {ItemSegmentType.Floor, LA_SAN},
        {ItemSegmentType.SanBT, LA_SAN},
        {ItemSegmentType.Ceiling, LA_TRAN},
        {ItemSegmentType.Layer, LA_OP},
        {ItemSegmentType.Hole, LA_LOTHUNG},
        {ItemSegmentType.Beam, LA_DAM},
        {ItemSegmentType.Melronia, LA_LANHTO},
        {ItemSegmentType.OutsideWall, LA_TRATNGOAI},
        {ItemSegmentType.Other, LA_KT_KHAC}
    }

    Public Items As New List(Of ItemSegment)

    Public Property Line As Line

    Friend Property Rectangle As Rectangle
    ''' <summary>
    ''' Ðóğôºng d·ªæc/Ðóğôºng ngang
    ''' </summary>
    Public Property DaiAddress As String

    Public Property RongAddress As String

    Public Count As Integer = 1
    ''' <summary>
    ''' Elevation
    ''' </summary>
    Public Property E As Double
    Public Property BlockReference As BlockReference
    Public Property Solid3d As Solid3d
    Public Property BlockName As String
    Public Property Curve As Curve
    Public Property RCLeft As Curve
    Public Property RCRight As Curve
    ''' <summary>
    ''' Cá»™ng gá»™p dá»±a theo object nÃ y
    ''' </summary>
    Public Property IsCount As Boolean
    Public Property ObjectId As ObjectId
    ''' <summary>
    ''' TáºŠp há»£p chá»©a id Ä‘á»•i tÆ°á»£ng Ä‘Æ°á»£c tá»a tháº•y á»Ÿ vá»‹ trÃ­ nÃ y!
    ''' </summary>
    Public Property ObjectIdCollection As ObjectIdCollection = New ObjectIdCollection
    Public Property HasWall As Boolean = True

    Public CLeft As Curve
    Public CRight As Curve
    Public Sub SaveTo(ent As Entity)
        ' ObjectId.Null fills this slot when there is no block reference, so later values keep
        ' their positions; ReadFrom skips this slot.
        Dim handle0 As Object = If(Me.BlockReference IsNot Nothing, CObj(Me.BlockReference.Handle), CObj(ObjectId.Null))
        ' ReadFrom reads these values at indexes 1 to 11, with index 0 holding the application
        ' name, so reordering them shifts every later value.
        Xdatas.AddXdata(ent, XName, {Name, Me.ItemSegmentType, B, H, T, E, handle0, P01, P02, Prefix, If(HasWall, 1, 0)})
    End Sub
    Public Shared Function ReadFrom(d As DBObject) As ItemSegment
        Dim rs = d.GetXDataForApplication(XName)
        ' Missing xdata, or fewer than seven values, yields a blank segment instead of an error.
        If rs Is Nothing Then Return New ItemSegment()
        Dim arr = rs.AsArray()
        If arr.Length < 7 Then Return New ItemSegment()
        ReadFrom = New ItemSegment() With {
            .Name = arr(1).Value.ToString(),
            .ItemSegmentType = arr(2).Value.ToString().ToEnum(ItemSegmentType.Other),
            .B = CDouble(arr(3).Value.ToString, 0),
            .H = CDouble(arr(4).Value.ToString, 0),
            .T = CDouble(arr(5).Value.ToString, 0),
            .E = CDouble(arr(6).Value.ToString, 0)
            }
        ' Trailing values are optional. A failed conversion stops reading here but keeps the
        ' values already assigned.
        Try
            If arr.Length >= 9 Then ReadFrom.P01 = CType(arr(8).Value, Point3d)
            If arr.Length >= 10 Then ReadFrom.P02 = CType(arr(9).Value, Point3d)
            If arr.Length >= 11 Then ReadFrom.Prefix = CStr(If(String.IsNullOrEmpty(CStr(arr(10).Value)), ReadFrom.ItemSegmentType.GetPrefix(), arr(10).Value))
            If arr.Length >= 12 Then ReadFrom.HasWall = arr(11).Value.ToString.IsTrue()
        Catch ex As Exception

        End Try
        ' A name equal to the default label that OtherObjects lists for this type is cleared.
        If ReadFrom.Name.Eq(Mat_Bang_Tuong.MyCommands._TaoCKWPF.OtherObjects(Mat_Bang_Tuong.MyCommands._TaoCKWPF.ItemTypes.IndexOf(ReadFrom.ItemSegmentType))) Then
            ReadFrom.Name = ""
        End If
        ReadFrom.BlockReference = TryCast(d, BlockReference)
        ReadFrom.Curve = TryCast(d, Curve)
        If ReadFrom.Curve IsNot Nothing Then
            ReadFrom.P01 = BeamInforExtensions.GetUpperLeft(ReadFrom.Curve.StartPoint, ReadFrom.Curve.EndPoint)
            ReadFrom.P02 = BeamInforExtensions.GetLowerRight(ReadFrom.Curve.StartPoint, ReadFrom.Curve.EndPoint)
            If (ReadFrom.ItemSegmentType = ItemSegmentType.Melronia OrElse ReadFrom.ItemSegmentType = ItemSegmentType.Beam) Then
                ' For Beam and Melronia, a four-sided outline explodes into four lines, and after
                ' sorting by length the two shortest are the ends. For example, a 200 by 3000
                ' outline gives L = 3000 and B = 200. Any other count keeps the corner-based
                ' points.
                With ReadFrom.Curve.Explode.ToList(Of Line).Where(Function(x) x.Length > 1).OrderBy(Function(f) f.Length).ToList
                    If .Count = 4 Then
                        ReadFrom.P01 = .Item(0).MidPoint
                        ReadFrom.P02 = .Item(1).MidPoint
                        ReadFrom.L = Math.Round(ReadFrom.P01.DistanceTo(ReadFrom.P02))
                        ReadFrom.B = Math.Round(.Item(0).Length, 1)
                    End If
                End With
            End If
        End If
        ReadFrom.ObjectId = d.ObjectId
    End Function
    ''' <summary>
    ''' For example, B = 220 and H = 500.5 give "220x500.5".
    ''' </summary>
    Public Function GetBxH() As String
        Return Me.B.ToString("0.##") + "x" + Me.H.ToString("0.##")
    End Function
    Friend Sub UpdateFrom(c As Curve)
        Curve = c
        ' A curve with fewer than four coordinates is replaced by a closed outline offset by
        ' max(55, B/2): B = 200 gives 100, and B = 80 gives 55.
        If Curve.Coordinates.Count < 4 Then
            Dim pollLo As Polyline = Curves.FromVertexs(Curves.RecOffsetTo(c.StartPoint, c.EndPoint, Math.Max(55, B * 0.5), 0, True).ToArray())
            pollLo.Closed = True
            pollLo.ConstantWidth = 5
            Curve = pollLo
        End If

        ' The axis points come from the original c, not from the replacement outline.
        P01 = BeamInforExtensions.GetUpperLeft(c.StartPoint, c.EndPoint)
        P02 = BeamInforExtensions.GetLowerRight(c.StartPoint, c.EndPoint)
        L = P01.Dist2d(P02)
        Line = New Line(P01, P02)
        ' The unit normal is turned 90 degrees counterclockwise about Z. For P01 (0,0), P02
        ' (1000,0) and B = 200, CLeft lies on y = 100 and CRight on y = -100.
        Dim dis01 = P01.GetVectorTo(P02).RotateBy(Math.PI / 2, Vector3d.ZAxis).GetNormal()
        CLeft = CType(Line.Clone, Curve)
        CLeft.TransformBy(Matrix3d.Displacement(dis01 * 0.5 * B))
        CRight = CType(Line.Clone, Curve)
        CRight.TransformBy(Matrix3d.Displacement(-dis01 * 0.5 * B))
        Me.Rectangle = New Rectangle(Curve)

    End Sub
End Class

End Namespace

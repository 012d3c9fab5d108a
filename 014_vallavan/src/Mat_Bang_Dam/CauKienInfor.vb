' Holds the data for one steel item (SteelInfor) and for a component that groups such items
' (CauKienInfor). Both are marked serializable. The full constructor first clears every text field
' through INIT, then stores the component name and count, then derives default values from the
' block's real name in UpdateThepLoai, and finally copies block data with SetValue. Because
' SetValue runs last, anything it writes takes precedence over those defaults. ValidateDAI
' measures a length from the item's L1, L3, DK, CD, H, D and SV values.
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Namespace Mat_bang_dam
    <Serializable()>
    Partial Public Class SteelInfor
        ''' <summary>
        ''' Typed Object so that whatever br.Property returns for "leg1" or "leg2" can be stored and
        ''' later written back to a drawn block unchanged. Nothing means no value was read.
        ''' </summary>
        Public Property LEG1 As Object
        Public Property LEG2 As Object

#Region "INIT"
        ''' <summary>
        ''' Leaves every property at its type default. TongHopThanhThep uses it for split pieces
        ''' whose fields it copies one by one.
        ''' </summary>
        Sub New()

        End Sub
        Sub New(br As BlockReference, tenCK As String, soLuongCK As String, Optional ByVal realname As String = "")
            INIT()
            UpdateTenCK(br, tenCK, soLuongCK)
            ' An empty realname falls back to the block's own RealName, so callers may omit it.
            If realname = "" Then
                realname = br.RealName
            End If
            UpdateThepLoai(realname)
            UpdateSteelInfor(br)
        End Sub
        ''' <summary>
        ''' Sets every text field to an empty string so later string calls and comparisons do not
        ''' meet Nothing. X and Y start at "0" instead.
        ''' </summary>
        Sub INIT()
            Me.Block = ""

            Me.RealName = ""

            Me.TenCK = ""
            Me.SoLuongCK = ""


            Me.SH = ""
            Me.TL = ""
            Me.STT = ""
            Me.DK = ""
            Me.CD = ""
            Me.SL1 = ""
            Me.SLA = ""
            Me.KHOI_LUONG_DVI = ""
            Me.KHOI_LUONG_TT = ""
            Me.DAI = ""
            Me.SL = ""
            Me.SLT = ""

            Me.M = ""
            Me.L1 = ""
            Me.L2 = ""
            Me.L3 = ""
            Me.L4 = ""
            Me.L5 = ""
            Me.L6 = ""
            Me.L7 = ""
            Me.D = ""
            Me.R = ""
            Me.H = ""
            Me.SV = ""
            Me.KHOANG_NGHIENG = ""
            Me.Buoc = ""


            Me.X = "0"
            Me.Y = "0"
        End Sub

        Public Sub UpdateTenCK(br As BlockReference, tenCK As String, soLuongCK As String)
            Me.TenCK = tenCK
            Me.SoluongCK = soLuongCK
        End Sub
        Public Property TenCK As String

        Public Property SoluongCK As String

        ''' <summary>
        ''' Example: realname "thep-loai-d16" splits on "-", the last piece is "d16", and DK becomes
        ''' "16". A name without "-" uses the whole name. basex seeds DAI, L2 and L3, and the
        ''' remaining fields get fixed starting values, overwriting whatever they held.
        ''' </summary>
        Public Sub UpdateThepLoai(realname As String, Optional basex As Double = 0)
            Dim Splits = realname.Split("-").ToList
            Me.RealName = realname


            Me.DK = Splits.Last.Replace("d", "").Replace("D", "")

            Me.DAI = basex.ToString
            Me.L2 = basex.ToString
            Me.L3 = basex.ToString

            Me.CD = "CD"

            Me.SL1 = "1"
            Me.SLA = "1"

            Me.D = "200"
            Me.R = "200"
            Me.H = "200"
            Me.SV = "200"
            Me.Buoc = "200"
        End Sub

        Function ValidateDAI() As String
            Dim p1 As Point3d = Point3d.Origin
            Dim p2 As Point3d = p1.Polar(Math.PI, Maths.ToDouble(Me.L1, 0d)).Polar(0d, Maths.ToDouble(Me.L3, 0))
            Dim p3 As Point3d = p2.Polar(0.5 * Math.PI, Maths.ToDouble(Me.DK, 30) + Maths.ToDouble(Me.CD, 5))

            ' p3 is snapped to the nearest point on a path built from the H, D and SV offsets
            ' around it. The returned length is then the straight distance from p2 to that point.
            p3 = Curves.FromVertexs(New Point3d() {p3, p3.Polar(1.5 * Math.PI, Maths.ToDouble(Me.H, 80)), p3.Polar(Math.PI, Maths.ToDouble(Me.D, 40)), p3.Polar(0.5 * Math.PI, Maths.ToDouble(Me.SV, 25)), p3}).
                GetClosestPointTo(p2, False)

            Return GetDAI(Me.Block, p2, p3)
        End Function
        Private Function GetDAI(blockname As String, p2 As Point3d, p3 As Point3d) As Double
            Return p2.Dist2d(p3)
        End Function
        ''' <summary>
        ''' Reads only the leading run of digits. "12ab3" gives 12, while "ab", "" or Nothing give
        ''' 0. A leading sign counts as a non-digit, so "-5" gives 0.
        ''' </summary>
        Private Function GetIntegerFromString(ByVal pstrString As String) As Integer
            Dim strString As String = ""
            Dim i As Integer = 0
            If IsNothing(pstrString) Then Return 0
            While i < pstrString.Length
                If Char.IsDigit(pstrString.Chars(i)) Then
                    strString = strString & pstrString.Chars(i)
                    i = i + 1
                Else
                    Exit While
                End If
            End While
            If strString Is Nothing OrElse strString.Length = 0 Then
                Return 0
            Else
                Return CType(strString, Integer)
            End If
        End Function
        Public Sub UpdateSteelInfor(br As BlockReference)
            SetValue(Me, br)

        End Sub
#End Region
    End Class

    ''' <summary>
    ''' Groups one component's name and count with the steel items listed under it.
    ''' </summary>
    <Serializable()>
    Public Class CauKienInfor
        Public Property TenCK As String
        Public Property SoluongCK As String

        Public Property Steels As List(Of SteelInfor)

    End Class
End Namespace

' Classifies a drawn rebar curve as a shape code and fills in its dimensions. FindMatchSteel
' stores the length, orients the curve, merges near-duplicate vertices, then tries the IsTH shape
' tests in a fixed order; the first one that matches sets Block and the leg lengths. If none match
' and findmore is set, it compares the vertex angles against the BlockTHVector templates. Most
' lengths pass through SteelInfor.Hieu_Chinh_Chieu_Daitk with the diameter DK and are then rounded
' by ToString1. The module also converts SteelInfor to the Mat_Bang_Dam type and writes a default
' record onto a curve.
Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.vallavan
Imports sxcad.Utils
Imports sxcad.Utils.Defs
Imports vallavan.Mat_Bang_Dam

Namespace Tao_Thep
Module SteelInforExts
    ''' <summary>
    ''' Builds a new Mat_Bang_Dam.SteelInfor and lets CopyPropertiesTo fill it from the source, so
    ''' the caller gets a separate object.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function ToMBDSteelInfor(st0 As Global.vallavan.Tao_Thep.SteelInfor) As Global.vallavan.Mat_Bang_Dam.SteelInfor
        Dim st As New Global.vallavan.Mat_Bang_Dam.SteelInfor
        st0.CopyPropertiesTo(st, False)
        Return st
    End Function
    ''' <summary>
    ''' Writes a fixed default record (straight TH.2 bar, L2 of 1000) onto the curve, after first
    ''' attaching xdata under the xmb name with an empty value.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Sub SaveSteelÌnfor(plc As Autodesk.AutoCAD.DatabaseServices.Curve, xmb As String)
        Dim st As New SteelInfor With {.Block = "TH.2", .L2 = "1000", .Name = "Thanh1", .CauKien = "Dầm T1", .SH = "1"}
        Xdatas.AddXdata(plc, xmb, "")
        st.SaveTo(plc)
    End Sub

    ''' <summary>
    ''' Tìm mã kết cấu phù hợp với 1 đối tượng
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Sub FindMatchSteel(st As SteelInfor, plc As Autodesk.AutoCAD.DatabaseServices.Curve, Optional findmore As Boolean = True)
        Dim pts As Autodesk.AutoCAD.Geometry.Point3dCollection
        'Cập nhật đường dài
        st.DAI = Math.Round(plc.Length, 0).ToString
        ' Reverses when either coordinate decreases, so the vertex order the tests see follows a
        ' consistent direction. A curve running toward +X but −Y is also reversed.
        If plc.EndPoint.X < plc.StartPoint.X OrElse plc.EndPoint.Y < plc.StartPoint.Y Then plc.ReverseCurve()
        'Trước tiên phân tích các vật thể là Đa giác
        pts = Coords.RemoveDuplicate(plc.Coordinates, 0.001 * plc.Length)
        ' The order matters. Each test returns at its first match, so for example a 4-vertex shape
        ' with two right angles becomes TH.9 before IsTH21 is tried.
        If IsTH2(st, plc, pts) Then Exit Sub
        If IsTH6(st, plc, pts) Then Exit Sub
        If IsTH9(st, plc, pts) Then Exit Sub
        If IsTH14(st, plc, pts) Then Exit Sub
        If IsTH21(st, plc, pts) Then Exit Sub
        If IsTH25(st, plc, pts) Then Exit Sub
        If IsTH100(st, plc, pts) Then Exit Sub
        ' When findmore is False, Block keeps whatever value it had on entry if no shape test
        ' matched.
        If Not findmore Then Exit Sub
        If pts.Count = 2 Then
            If BlockTHVector.Any(Function(x) x.Value.Count = 2) Then
                st.Block = BlockTHVector.FirstOrDefault(Function(x) x.Value.Count = 2).Key
            End If
        Else
            ' Only templates with the same vertex count are candidates.
            Dim tls = From it In BlockTHVector Where it.Value.Count = pts.Count
            Dim v1 = pts(0).GetVectorTo(pts(1))
            For Each pair In tls
                Dim v2 = pair.Value(0).GetVectorTo(pair.Value(1))
                ' a1 is the rotation between the drawn shape and the template, measured on their
                ' first segments. A template is accepted if every later segment differs by that
                ' same rotation.
                Dim a1 = v1.AngleOnPlane(New Plane) - v2.AngleOnPlane(New Plane)
                Dim m As Boolean = True
                ' The loop checks segments 1 through Count−2, so together with segment 0, which
                ' defines a1, every segment is covered.
                For icount = 1 To pair.Value.Count - 1 - 1
                    Dim v11 = pts(icount).GetVectorTo(pts(icount + 1))
                    Dim v22 = pair.Value(icount).GetVectorTo(pair.Value(icount + 1))
                    ' AngleOnPlane returns values in 0..2π, so a shifted angle may wrap around.
                    ' For example, with a1 = π/2 and a template segment at 3π/2, the sum is 2π,
                    ' which matches a drawn segment at 0 through the −2π variant. The tolerance is
                    ' 0.1 rad.
                    If Not Eq(v11.AngleOnPlane(New Plane), a1 + v22.AngleOnPlane(New Plane), 0.1) _
                        AndAlso Not Eq(v11.AngleOnPlane(New Plane), a1 + v22.AngleOnPlane(New Plane) - Math.PI * 2, 0.1) _
                        AndAlso Not Eq(v11.AngleOnPlane(New Plane), a1 + v22.AngleOnPlane(New Plane) + Math.PI * 2, 0.1) Then
                        m = False
                    End If
                Next
                ' The first template that passes wins. If none passes, Block is left as it was.
                If m Then
                    st.Block = pair.Key
                    Exit For
                End If
            Next
        End If
    End Sub
    <Runtime.CompilerServices.Extension()> Public Function IsTH2(st As SteelInfor, plc As Autodesk.AutoCAD.DatabaseServices.Curve, pts As Autodesk.AutoCAD.Geometry.Point3dCollection) As Boolean
        If pts.Count = 2 Then
            st.Block = "TH.2"
            ' L2 becomes the whole rounded length already stored in DAI, with no diameter
            ' correction.
            st.L2 = Maths.CInt(st.DAI, 0).ToString
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Requires an L shape: three vertices with a right angle at the middle one. L2 is the longer
    ''' leg and L1 the shorter, so legs of 300 and 1200 give L1 = 300 and L2 = 1200.
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function IsTH6(st As SteelInfor, plc As Autodesk.AutoCAD.DatabaseServices.Curve, pts As Autodesk.AutoCAD.Geometry.Point3dCollection) As Boolean
        If pts.Count = 3 AndAlso Eq(Coords.InternalAngle(pts(0), pts(1), pts(2)), Math.PI / 2, 0.1) Then
            st.Block = "TH.6"
            st.L2 = Math.Max(Coords.Dist2d(pts(0), pts(1)), Coords.Dist2d(pts(2), pts(1)))
            st.L1 = Math.Min(Coords.Dist2d(pts(0), pts(1)), Coords.Dist2d(pts(2), pts(1)))
            Return True
        Else
            Return False
        End If
    End Function
    <Runtime.CompilerServices.Extension()> Public Function IsTH9(st As SteelInfor, plc As Autodesk.AutoCAD.DatabaseServices.Curve, pts As Autodesk.AutoCAD.Geometry.Point3dCollection) As Boolean
        ' Requires four vertices with right angles at both inner vertices. L1, L2 and L3 follow
        ' the drawing order and are not diameter-corrected.
        If pts.Count = 4 AndAlso Eq(Coords.InternalAngle(pts(0), pts(1), pts(2)), Math.PI / 2, 0.1) AndAlso Eq(Coords.InternalAngle(pts(1), pts(2), pts(3)), Math.PI / 2, 0.1) Then
            st.Block = "TH.9"
            st.L2 = Coords.Dist2d(pts(2), pts(1))
            st.L1 = Coords.Dist2d(pts(0), pts(1))
            st.L3 = Coords.Dist2d(pts(2), pts(3))
            Return True
        Else
            Return False
        End If
    End Function
    <Runtime.CompilerServices.Extension()> Public Function IsTH14(st As SteelInfor, plc As Autodesk.AutoCAD.DatabaseServices.Curve, pts As Autodesk.AutoCAD.Geometry.Point3dCollection) As Boolean
        'Trường hợp dài xác định trước
        If pts.Count > 5 AndAlso st.Block.Eq("TH.14") Then
            Dim p2 = SteelInfor.AlignMaxLengthToXAxis(plc)
            Dim wb = p2.Width
            wb = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(wb, ToDouble(st.DK, 0)), 0)
            Dim hb = p2.Height
            hb = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(hb, ToDouble(st.DK, 0)), 0)
            st.L1 = Math.Min(hb, wb)
            st.L2 = Math.Max(hb, wb)
            'Mỗi góc sẽ trừ đi đường kính tương ứng với nó
            'Nên chiều dài sẽ bằng đường kính nhân với số góc
            st.DAI = (ToDouble(st.L1, 0) * 2 + ToDouble(st.L2, 0) * 2 + ToDouble(st.M, 0) * 2)
            st.DAI = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(ToDouble(st.DAI, 0), ToDouble(st.DK, 0)), 0)
            Return True
        End If

        ' Requires five vertices with right angles at the three inner ones.
        If pts.Count = 5 AndAlso Eq(Coords.InternalAngle(pts(0), pts(1), pts(2)), Math.PI / 2, 0.1) AndAlso Eq(Coords.InternalAngle(pts(1), pts(2), pts(3)), Math.PI / 2, 0.1) AndAlso Eq(Coords.InternalAngle(pts(2), pts(3), pts(4)), Math.PI / 2, 0.1) Then
            st.Block = "TH.14"
            Dim wb = Coords.Dist2d(pts(2), pts(1))
            wb = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(wb, ToDouble(st.DK, 0)), 0)
            Dim hb = Coords.Dist2d(pts(2), pts(3))
            hb = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(hb, ToDouble(st.DK, 0)), 0)
            ' M is the amount by which the first leg overruns the opposite side. For example, 450
            ' − 400 gives 50 before correction.
            Dim mb = Coords.Dist2d(pts(0), pts(1)) - Coords.Dist2d(pts(2), pts(3))
            mb = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(mb, ToDouble(st.DK, 0)), 0)
            st.M = mb
            st.L1 = Math.Min(hb, wb)
            st.L2 = Math.Max(hb, wb)
            'Mỗi góc sẽ trừ đi đường kính tương ứng với nó
            'Nên chiều dài sẽ bằng đường kính nhân với số góc
            st.DAI = (ToDouble(st.L1, 0) * 2 + ToDouble(st.L2, 0) * 2 + ToDouble(st.M, 0) * 2)
            st.DAI = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(ToDouble(st.DAI, 0), ToDouble(st.DK, 0)), 0)
            Return True
        Else
            Return False
        End If
    End Function
    <Runtime.CompilerServices.Extension()> Public Function IsTH21(st As SteelInfor, plc As Autodesk.AutoCAD.DatabaseServices.Curve, pts As Autodesk.AutoCAD.Geometry.Point3dCollection, Optional recal As Boolean = True) As Boolean
        ' Requires four vertices with neither inner angle a right angle.
        If pts.Count = 4 AndAlso Not Eq(Coords.InternalAngle(pts(0), pts(1), pts(2)), Math.PI / 2, 0.1) AndAlso Not Eq(Coords.InternalAngle(pts(1), pts(2), pts(3)), Math.PI / 2, 0.1) Then
        Else
            Return False
        End If
        ' The first and last legs must point the same way, which gives a cranked bar rather than a
        ' zigzag.
        If pts(0).GetVectorTo(pts(1)).IsCodirectionalTo(pts(2).GetVectorTo(pts(3)), New Autodesk.AutoCAD.Geometry.Tolerance(0.1, 0.1)) Then
            st.Block = "TH.21"
            ' With recal False, only Block is set and any lengths already stored are kept.
            If recal Then
                st.L2 = Coords.Dist2d(pts(2), pts(1))
                st.L2 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(ToDouble(st.L2, 0), ToDouble(st.DK, 0)), 0)
                st.L1 = Coords.Dist2d(pts(0), pts(1))
                st.L1 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(ToDouble(st.L1, 0), ToDouble(st.DK, 0)), 0)
                st.L3 = Coords.Dist2d(pts(2), pts(3))
                st.L3 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(ToDouble(st.L3, 0), ToDouble(st.DK, 0)), 0)
            End If
            Return True
        Else
            Return False
        End If
    End Function
    <Runtime.CompilerServices.Extension()> Public Function IsTH25(st As SteelInfor, plc As Autodesk.AutoCAD.DatabaseServices.Curve, pts As Autodesk.AutoCAD.Geometry.Point3dCollection, Optional recal As Boolean = True) As Boolean
        If pts.Count <> 5 Then Return False
        ' At least one of the two end legs must be parallel, in the same direction, to the segment
        ' two steps away from it.
        If Not pts(3).GetVectorTo(pts(4)).IsCodirectionalTo(pts(1).GetVectorTo(pts(2)), New Autodesk.AutoCAD.Geometry.Tolerance(0.1, 0.1)) AndAlso _
            Not pts(0).GetVectorTo(pts(1)).IsCodirectionalTo(pts(2).GetVectorTo(pts(3)), New Autodesk.AutoCAD.Geometry.Tolerance(0.1, 0.1)) Then Return False
        Dim g1 = Coords.InternalAngle(pts(0), pts(1), pts(2))
        Dim d1 = Coords.InternalAngle(pts(1), pts(2), pts(3))
        ' The right angle must sit at index 1 and the bend at index 2 must not be square. The
        ' mirrored case is accepted by reversing the points so that the same L1–L4 assignment
        ' applies.
        If Eq(Coords.InternalAngle(pts(0), pts(1), pts(2)), Math.PI / 2, 0.1) AndAlso Not Eq(Coords.InternalAngle(pts(1), pts(2), pts(3)), Math.PI / 2, 0.1) Then
            'ok
        Else
            Dim g2 = Coords.InternalAngle(pts(2), pts(3), pts(4))
            Dim d2 = Coords.InternalAngle(pts(1), pts(2), pts(3))
            If Eq(Coords.InternalAngle(pts(2), pts(3), pts(4)), Math.PI / 2, 0.1) AndAlso Not Eq(Coords.InternalAngle(pts(1), pts(2), pts(3)), Math.PI / 2, 0.1) Then
                'Nếu về phía góc vuông lớn hơn, ta phải đảo điểm để sử dụng nhất quán 1 huy8 thức duy nhất xác định chiều dài L3
                pts = pts.Reverse()
            Else
                Return False
            End If
        End If
        st.Block = "TH.25"
        If recal Then
            st.L1 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(Coords.Dist2d(pts(0), pts(1)), ToDouble(st.DK, 0)), 0)
            st.L2 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(Coords.Dist2d(pts(1), pts(2)), ToDouble(st.DK, 0)), 0)
            st.L4 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(Coords.Dist2d(pts(3), pts(4)), ToDouble(st.DK, 0)), 0)
            ' L3 is the remainder of the curve length after the corrected and rounded L1, L2 and
            ' L4. For example, 1500 − 200 − 300 − 400 gives 600 before correction.
            st.L3 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(plc.Length - CDouble(st.L1, 0) - CDouble(st.L2, 0) - CDouble(st.L4, 0), ToDouble(st.DK, 0)), 0)
        End If
        Return True
    End Function
    <Runtime.CompilerServices.Extension()> Public Function IsTH100(st As SteelInfor, plc As Autodesk.AutoCAD.DatabaseServices.Curve, pts As Autodesk.AutoCAD.Geometry.Point3dCollection, Optional recal As Boolean = True) As Boolean
        ' Requires six vertices with right angles at both ends, each end hook parallel to its
        ' mirror segment.
        If pts.Count = 6 AndAlso Eq(Coords.InternalAngle(pts(0), pts(1), pts(2)), Math.PI / 2, 0.1) AndAlso Eq(Coords.InternalAngle(pts(3), pts(4), pts(5)), Math.PI / 2, 0.1) AndAlso pts(3).GetVectorTo(pts(4)).IsCodirectionalTo(pts(1).GetVectorTo(pts(2)), New Autodesk.AutoCAD.Geometry.Tolerance(0.1, 0.1)) AndAlso pts(5).GetVectorTo(pts(4)).IsCodirectionalTo(pts(0).GetVectorTo(pts(1)), New Autodesk.AutoCAD.Geometry.Tolerance(0.1, 0.1)) Then
        Else
            Return False
        End If
        st.Block = "TH.100"
        Dim v1 = pts(1).GetVectorTo(pts(0))
        ' Reverses the points when pts(3) lies nearer the side opposite the first leg's direction.
        ' This fixes which end supplies L1/L2 and which supplies L4/L5.
        If Coords.Dist2d(pts(2) + v1, pts(3)) > Coords.Dist2d(pts(2) - v1, pts(3)) Then pts = pts.Reverse()
        If recal Then
            st.L1 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(Coords.Dist2d(pts(0), pts(1)), ToDouble(st.DK, 0)), 0)
            st.L5 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(Coords.Dist2d(pts(4), pts(5)), ToDouble(st.DK, 0)), 0)
            st.L2 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(Coords.Dist2d(pts(1), pts(2)), ToDouble(st.DK, 0)), 0)
            st.L4 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(Coords.Dist2d(pts(3), pts(4)), ToDouble(st.DK, 0)), 0)
            ' Like TH.25, L3 is whatever length remains after the four other corrected legs.
            st.L3 = ToString1(SteelInfor.Hieu_Chinh_Chieu_Daitk(plc.Length - CDouble(st.L1, 0) - CDouble(st.L5, 0) - CDouble(st.L2, 0) - CDouble(st.L4, 0), ToDouble(st.DK, 0)), 0)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Rounds a numeric string to i decimals and formats it with exactly that many digits. For
    ''' example, ("1234.6", 0) gives "1235".
    ''' </summary>
    <Runtime.CompilerServices.Extension()> Public Function ToString1(d As String, i As Integer) As String
        Dim pool = "0"
        If i > 0 Then
            pool = "0."
            For k = 0 To i - 1
                pool = pool & "0"
            Next
        End If
        ' Math.Round throws when i is outside 0 to 15.
        Return Math.Round(ToDouble(d, 0), i).ToString(pool)
    End Function
End Module
End Namespace

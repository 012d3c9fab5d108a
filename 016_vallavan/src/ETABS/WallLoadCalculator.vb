Imports System.Collections.Generic
Imports System.Linq
Imports Autodesk.AutoCAD.Geometry

Namespace ETABS
    ''' <summary>
    ''' K?t qu? phân phát l?c t??ng lên d?m d?
    ''' </summary>
    Public Class WallLoadResult
        ''' <summary>D?m dé? (t? BeamInfor)</summary>
        Public Property SupportBeam As Mat_Bang_Dam.BeamInfor = Nothing

        ''' <summary>Tên d?m dé? (BeamName trong ModelHandler)</summary>
        Public Property BeamName As String = ""

        ''' <summary>Tên t??ng (P1, P2, ...)</summary>
        Public Property WallName As String = ""

        ''' <summary>L?c phân b? (kN/m) – ?ã nhân dôi n?u có 2 t??ng song sát</summary>
        Public Property LoadPerMeter As Double = 0

        ''' <summary>V? trí b?t ??u rãi l?c (0~1 theo chi?u dài d?m)</summary>
        Public Property StartDist As Double = 0

        ''' <summary>V? trí k?t thúc rãi l?c (0~1 theo chi?u dài d?m)</summary>
        Public Property EndDist As Double = 1

        ''' <summary>Chi?u cao thông th?y t??ng (mm)</summary>
        Public Property HeightNet As Double = 0

        ''' <summary>Chi?u dày t??ng (mm)</summary>
        Public Property Thickness As Double = 0

        ''' <summary>T? l? c?a/c?a s? trong t??ng</summary>
        Public Property DoorWindowRatio As Double = 0

        ''' <summary>Mô t? k?t qu?</summary>
        Public ReadOnly Property Description As String
            Get
                Return $"Tường {WallName}: B={Thickness}mm, H={HeightNet}mm, trừ cửa {DoorWindowRatio:P0} → q={LoadPerMeter:F2} kN/m → Dầm {BeamName}"
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class tính toán l?c t??ng lên d?m d?
    ''' S? d?ng logic du?c tách t? Custom_EBeam.vb
    ''' </summary>
    Public Class WallLoadCalculator
        ''' <summary>Tr?ng l??ng riêng g?ch ?? (kN/m?) - M?c ??nh: 18</summary>
        Public Const GAMMA_DEFAULT As Double = 18.0

        ''' <summary>L?c trát (0.5-0.8 kN/m?) - M?c ??nh: 0.6</summary>
        Public Const Q_TRAT_PER_M2 As Double = 0.6

        ''' <summary>
        ''' Tính toán l?c t??ng lên d?m d?
        ''' </summary>
        ''' <param name="walls">Danh sách thông tin t??ng (ModelWalls)</param>
        ''' <param name="segments">Danh sách ItemSegment (?? detect c?a)</param>
        ''' <param name="beams">Danh sách thông tin d?m</param>
        ''' <param name="hTang">Chi?u cao t?ng (mm)</param>
        ''' <param name="hDam">Chi?u cao d?m (mm) - M?c ??nh: 400</param>
        ''' <param name="gamma">Tr?ng l??ng riêng - M?c ??nh: 18 kN/m?</param>
        ''' <param name="qTrat">Tv?ng trát - M?c ??nh: 0.6 kN/m?</param>
        ''' <returns>List WallLoadResult</returns>
        Public Shared Function Calculate(walls As List(Of WallInfor),
                                          segments As List(Of Mat_Bang_Dam.ItemSegment),
                                          beams As List(Of Mat_Bang_Dam.BeamInfor),
                                          hTang As Double,
                                          Optional hDam As Double = 400,
                                          Optional gamma As Double = GAMMA_DEFAULT,
                                          Optional qTrat As Double = Q_TRAT_PER_M2) As List(Of WallLoadResult)

            Dim results As New List(Of WallLoadResult)()

            If walls Is Nothing OrElse walls.Count = 0 Then Return results
            If beams Is Nothing OrElse beams.Count = 0 Then Return results

            ' Chi?u cao thông th?y t??ng
            Dim hNet = hTang - hDam
            ' A beam as deep as the storey or deeper would give no clear height, so 80% of the
            ' storey is used instead. Example: hTang 3300, hDam 400 gives 2900 mm.
            If hNet <= 0 Then hNet = hTang * 0.8

            ' ---------------------------------------------------------
            ' V òng l?p 1: Duy?t t??ng
            ' ---------------------------------------------------------
            For Each wall In walls
                ' 1. Tính toán thông s?
                Dim B_mm = If(wall.B < 1, wall.B * 1000, wall.B)
                ' The line above reads a thickness under 1 as metres (0.22 becomes 220 mm). Zero
                ' or negative ends up here as 100 mm.
                If B_mm <= 0 Then B_mm = 100

                Dim L_mm As Double = wall.P01.DistanceTo(wall.P02)
                ' Walls under 1 mm long give no result and no debug line.
                If L_mm < 1 Then Continue For

                ' 2. Tính t? l? c?a (% bù tr?)
                Dim ratioCuaSo As Double = 0
                If segments IsNot Nothing Then
                    ratioCuaSo = CalculateDoorWindowRatio(wall, segments, hNet)
                End If

                ' 3. Tính l?c
                Dim hNet_m = hNet / 1000.0
                Dim tDay_m = B_mm / 1000.0

                ' Openings reduce only the masonry term. The plaster term uses the full clear
                ' height. Example: 18 × 0.22 × 2.9 × (1 − 0.2) = 9.19, plus 0.6 × 2.9 = 1.74,
                ' gives q = 10.93 kN/m.
                Dim q_tuong_kNm = gamma * tDay_m * hNet_m * (1 - ratioCuaSo)
                Dim q_trat_kNm = qTrat * hNet_m
                Dim q_tong_kNm = q_tuong_kNm + q_trat_kNm

                EDs.Princ($"DEBUG TƯỜNG: B={B_mm}mm, L={Math.Round(L_mm)}mm, P1={wall.P01}, P2={wall.P02}, %Cửa={ratioCuaSo:P1}, q={q_tong_kNm:F2}kN/m", "")

                ' 4. Tìm th?t s? t?t c? các d?m d?
                Dim supportingBeams = FindSupportingBeams(wall, beams)

                ' N?u không có d?m d?, b? qua (Không t?o load 0 v? sau)
                If supportingBeams.Count = 0 Then
                    EDs.Princ("   --> Bỏ qua: Không tìm thấy dầm đỡ phù hợp (song song và cách < 800mm)", "")
                    Continue For
                End If

                ' L?p qua T?T C? d?m d? tìm du?c
                For Each targetBeam In supportingBeams
                    ' 5. Tính toán ??i ch?a
                    Dim PsL_mm As Double = targetBeam.P01.DistanceTo(targetBeam.P02)
                    ' Every supporting beam found gets the full q of the wall. The load is not
                    ' split between beams. The default 0 to 1 covers the whole beam.
                    Dim start_pos As Double = 0.0
                    Dim end_pos As Double = 1.0

                    ' Beams 1 mm long or shorter skip the projection and take the load over their
                    ' whole length.
                    If PsL_mm > 1.0 Then
                        Dim dir As Vector3d = (targetBeam.P02 - targetBeam.P01).GetNormal()

                        Dim v1 As Vector3d = wall.P01 - targetBeam.P01
                        Dim v2 As Vector3d = wall.P02 - targetBeam.P01

                        ' Gives the wall end's position along the beam as a fraction of beam
                        ' length, which can fall below 0 or above 1. Example: 1500 mm along a 6000
                        ' mm beam gives 0.25.
                        Dim d1 As Double = v1.DotProduct(dir) / PsL_mm
                        Dim d2 As Double = v2.DotProduct(dir) / PsL_mm

                        ' The wall ends may run in either direction relative to the beam, so the
                        ' interval is ordered here.
                        Dim minD As Double = Math.Min(d1, d2)
                        Dim maxD As Double = Math.Max(d1, d2)

                        ' A 1% tolerance past either beam end still counts as touching.
                        If maxD < -0.01 OrElse minD > 1.01 Then
                            Continue For ' Khác tr?c, b? qua d?m này
                        End If

                        ' The load interval is cut to the beam, so any part of the wall beyond its
                        ' ends is dropped.
                        start_pos = Math.Max(0.0, minD)
                        end_pos = Math.Min(1.0, maxD)

                        ' Overlaps under 1% of the beam length are dropped.
                        If (end_pos - start_pos) < 0.01 Then
                            Continue For
                        End If
                    End If

                    EDs.Princ($"   --> Dầm đỡ: {targetBeam.Name} (L_dầm={Math.Round(PsL_mm)}). Rải lực từ {start_pos:F2} đến {end_pos:F2}", "")

                    ' 6. T?o k?t qu?
                    results.Add(New WallLoadResult() With {
                        .SupportBeam = targetBeam,
                        .BeamName = targetBeam.Name,
                        .WallName = wall.Name,
                        .LoadPerMeter = Math.Round(q_tong_kNm, 2),
                        .StartDist = Math.Round(start_pos, 4),
                        .EndDist = Math.Round(end_pos, 4),
                        .HeightNet = hNet,
                        .Thickness = B_mm,
                        .DoorWindowRatio = ratioCuaSo
                    })
                Next
            Next

            Return results
        End Function

        ''' <summary>
        ''' Tính t? l? c?a/c?a s? trong t??ng
        ''' </summary>
        Private Shared Function CalculateDoorWindowRatio(wall As WallInfor,
                                                           segments As List(Of Mat_Bang_Dam.ItemSegment),
                                                           hNet As Double) As Double
            Dim L_mm As Double = wall.P01.DistanceTo(wall.P02)
            ' Zero-length walls report no openings. This also keeps the division below from
            ' running on zero area.
            If L_mm < 1 Then Return 0

            Dim areaTuong = L_mm * hNet
            Dim areaCuaSo As Double = 0

            ' Any segment whose midpoint lies within 500 mm of the wall segment counts as an
            ' opening, whatever its direction. One segment near two walls is counted for both.
            For Each seg In segments
                If seg Is Nothing Then Continue For

                Dim segCenter As New Autodesk.AutoCAD.Geometry.Point3d(
                    (seg.P01.X + seg.P02.X) / 2, (seg.P01.Y + seg.P02.Y) / 2, 0)
                Dim wallCenter As New Autodesk.AutoCAD.Geometry.Point3d(
                    (wall.P01.X + wall.P02.X) / 2, (wall.P01.Y + wall.P02.Y) / 2, 0)

                Dim dist = DistancePointToLine(segCenter, wall.P01, wall.P02)

                If dist < 500 Then ' <500mm là c?a
                    Dim L_win = seg.P01.DistanceTo(seg.P02)
                    ' A segment with no height counts as 0.6 × hNet, the value of Q_TRAT_PER_M2.
                    ' Changing that constant changes this too.
                    Dim H_win = If(seg.H > 0, seg.H, hNet * Q_TRAT_PER_M2)
                    areaCuaSo += L_win * H_win
                End If
            Next

            ' Zero area is reachable only when hTang is zero or negative.
            If areaTuong <= 0 Then Return 0
            ' The cap keeps at least 20% of the masonry load. Example: one 1200×2200 window in a
            ' 6000×2900 wall gives 2.64e6 / 17.4e6 = 0.15.
            Return Math.Min(0.8, areaCuaSo / areaTuong)
        End Function

        ''' <summary>
        ''' Tìm d?m d?
        ''' </summary>
        Private Shared Function FindSupportingBeams(wall As WallInfor, beams As List(Of Mat_Bang_Dam.BeamInfor)) As List(Of Mat_Bang_Dam.BeamInfor)
            Dim candidates As New List(Of Mat_Bang_Dam.BeamInfor)()
            Dim wallDir = (wall.P02 - wall.P01).GetNormal()
            Dim wallCenter = New Point3d((wall.P01.X + wall.P02.X) / 2, (wall.P01.Y + wall.P02.Y) / 2, 0)

            For Each beam In beams
                Dim beamDir = (beam.P02 - beam.P01).GetNormal()
                ' The absolute value makes beam and wall direction irrelevant. 0.7 accepts beams
                ' within about 45.6° of the wall.
                Dim dot = Math.Abs(wallDir.DotProduct(beamDir))

                ' Ng??ng dot product 0.7
                If dot > 0.7 Then
                    Dim beamCenter = New Point3d((beam.P01.X + beam.P02.X) / 2, (beam.P01.Y + beam.P02.Y) / 2, 0)

                    Dim distToBeamCenter = DistancePointToLine(beamCenter, wall.P01, wall.P02)
                    Dim distToWallCenter = DistancePointToLine(wallCenter, beam.P01, beam.P02)

                    ' Both distances are to clamped segments. The smaller one lets a short beam
                    ' beside a long wall, or the reverse, qualify.
                    Dim minDist = Math.Min(distToBeamCenter, distToWallCenter)
                    ' Ng??ng kho?ng cách 800mm
                    If minDist < 800 Then
                        candidates.Add(beam)
                    End If
                End If
            Next

            Return candidates
        End Function

        ''' <summary>
        ''' Kho?ng cách t? ?i?m ??n ???ng th?ng
        ''' </summary>
        Private Shared Function DistancePointToLine(p As Point3d, lineStart As Point3d, lineEnd As Point3d) As Double
            Dim lineVec = lineEnd - lineStart
            Dim lineLen = lineVec.Length

            ' A zero-length line falls back to the distance to its start point.
            If lineLen < 0.001 Then
                Return p.DistanceTo(lineStart)
            End If

            Dim t = ((p - lineStart).DotProduct(lineVec)) / (lineLen * lineLen)
            ' Clamping t gives the distance to the segment, not to the infinite line, so points
            ' past an end measure to that end.
            t = Math.Max(0, Math.Min(1, t))

            Dim proj = lineStart + t * lineVec
            Return p.DistanceTo(proj)
        End Function

    End Class

End Namespace

' Draws reinforcement details from picked curves. ChonVeDamCong collects the curves and, under a
' document lock, passes each one to Offset_Curve. Offset_Curve works in one transaction. It
' offsets the curve into bar lines for group 2 and group 1, an outline at full width, and
' transverse lines through RaiLineVuongGoc. It then adds labels, dimensions and a title, and
' finally calls VeDamCong_MC twice to place two cross-sections beside the plan. Every size comes
' from the shared DamCong argument, and every new entity goes into model space of the active
' drawing.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Tao_Thep
Imports vallavan.sxBasic

Imports System.Collections.Generic
Imports Autodesk.AutoCAD.Runtime

Public Module VeDamCong

    ''' <summary>
    ''' Prompts for curves and runs Offset_Curve on each, in selection order; a cancelled or empty
    ''' prompt ends without drawing anything.
    ''' </summary>
    Sub ChonVeDamCong(cl As DamCong)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim ed As Editor = doc.Editor

        ' Only lightweight polylines, lines, arcs and splines can be picked, since Offset_Curve
        ' needs a Curve it can offset.
        Dim fil1 As TypedValue() = New TypedValue() {
                New TypedValue(DxfCode.Operator, "<OR"),
                New TypedValue(0, "LWPOLYLINE"),
                New TypedValue(0, "LINE"),
                New TypedValue(0, "ARC"),
                New TypedValue(0, "SPLINE"),
                New TypedValue(DxfCode.Operator, "OR>")
            }
        Dim filter As New SelectionFilter(fil1)
        Dim dres As PromptSelectionResult = ed.GetSelection(filter)

        If dres.Status <> PromptStatus.OK Then Exit Sub

        ' Offset_Curve writes to the database, and writes made outside a document command context
        ' need this lock.
        Using doc.LockDocument()
            Dim objIds As ObjectId() = dres.Value.GetObjectIds()

            For Each curveId In objIds
                Offset_Curve(curveId, cl)
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Offset_Curve opens its own transaction and commits once at the end, so a curve that fails
    ''' before the commit leaves the drawing unchanged.
    ''' </summary>
    Public Sub Offset_Curve(curveId As ObjectId, cl As DamCong)
        Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Dim topCurve As Curve = Nothing

        Using tr As Transaction = db.TransactionManager.StartTransaction()
            Dim obj As Autodesk.AutoCAD.DatabaseServices.Entity = TryCast(tr.GetObject(curveId, OpenMode.ForRead), Autodesk.AutoCAD.DatabaseServices.Entity)
            ' A non-curve id returns before the commit, so the transaction is disposed and nothing
            ' is written.
            If obj Is Nothing OrElse Not TypeOf obj Is Curve Then Return
            Dim sourceCurve As Curve = CType(obj, Curve)

            Dim btr As BlockTableRecord = CType(tr.GetObject(SymbolUtilityServices.GetBlockModelSpaceId(db), OpenMode.ForWrite), BlockTableRecord)

            ' Determine offset direction
            Dim direction As Double = If(cl.CVeChieuDuong, 1, -1)
            ' Group 2 lines are added before group 1 lines, so the first entry is the first group
            ' 2 bar and the last entry is the last group 1 bar; RaiLineVuongGoc depends on this
            ' order.
            Dim offsetLines As New List(Of Curve)()

            Dim ptTL As Point3d = Point3d.Origin
            Dim ptTR As Point3d = Point3d.Origin
            Dim ptBL As Point3d = Point3d.Origin
            Dim ptBR As Point3d = Point3d.Origin

            Call Khoi_Tao_sxcad()

            ' Create multiple offset lines according to SL2
            Dim soThep1 As Integer = cl.SL2
            ' Bars are spread evenly from cover to B minus cover. With B=300, cover 25 and SL2=3,
            ' the offsets are 25, 150 and 275; a single bar goes to B/2=150. SL2=0 skips the loop.
            For k As Integer = 0 To soThep1 - 1
                Dim offsetDistance As Double
                If soThep1 = 1 Then
                    offsetDistance = cl.B / 2 ' Nếu chỉ có 1 thanh thì đặt giữa
                Else
                    ' Tính toán khoảng cách offset đều nhau
                    offsetDistance = cl.NorlazoVeThep + k * (cl.B - 2 * cl.NorlazoVeThep) / (soThep1 - 1)
                End If

                ' The sign of the offset picks the side of the curve; when an offset fails, no bar
                ' is drawn at that step.
                Dim offsetResult As DBObjectCollection = sourceCurve.GetOffsetCurves(direction * offsetDistance)

                If offsetResult IsNot Nothing AndAlso offsetResult.Count > 0 Then
                    ' Only the first offset piece is kept, as a clone. All the returned pieces are
                    ' disposed because none of them is added to the database.
                    Dim offsetCurve As Curve = CType(CType(offsetResult(0), Curve).Clone(), Curve)
                    For Each o As DBObject In offsetResult
                        o.Dispose()
                    Next
                    offsetCurve.Layer = LA_TC()

                    ' The recorded bar length is the offset curve's length minus both covers,
                    ' rounded; 6000 with a cover of 25 gives 5950.
                    Dim LTH As Double = Math.Round(offsetCurve.GetDistanceAtParameter(offsetCurve.EndParam) - 2 * cl.NorlazoVeThep, 0)
                    Dim CT As New SteelInfor With {
                        .Block = "TH.1",
                        .L2 = CStr(LTH),
                        .CauKien = cl.TenCK,
                        .SLA = cl.SoLuongCK * 1,
                        .SH = 2,
                        .DK = cl.DK2,
                        .SL1 = 1
                    }
                    ' Steel data is written only when IsNN allows it, but the xdata tag is always
                    ' attached.
                    If CT.IsNN Then CT.SaveTo(offsetCurve)
                    Call AddXdata(offsetCurve, "MIVELIA.MBD.TCT.MC", "")

                    btr.AppendEntity(offsetCurve)
                    tr.AddNewlyCreatedDBObject(offsetCurve, True)
                    offsetLines.Add(offsetCurve)
                End If
            Next

            ' Create multiple offset lines according to SL1
            Dim soThep2 As Integer = cl.SL1
            For k As Integer = 0 To soThep2 - 1
                Dim offsetDistance As Double
                If soThep2 = 1 Then
                    offsetDistance = cl.B / 2 ' Nếu chỉ có 1 thanh thì đặt giữa
                Else
                    ' Tính toán khoảng cách offset đều nhau
                    offsetDistance = cl.NorlazoVeThep + k * (cl.B - 2 * cl.NorlazoVeThep) / (soThep2 - 1)
                End If

                Dim offsetResult As DBObjectCollection = sourceCurve.GetOffsetCurves(direction * offsetDistance)

                If offsetResult IsNot Nothing AndAlso offsetResult.Count > 0 Then
                    Dim offsetCurve As Curve = CType(CType(offsetResult(0), Curve).Clone(), Curve)
                    For Each o As DBObject In offsetResult
                        o.Dispose()
                    Next
                    offsetCurve.Layer = LA_TC()

                    ' The first group 1 bar gives the top curve and the points for the group 1
                    ' label; the last one gives the corner used for the group 2 label.
                    If k = 0 Then
                        ptTL = offsetCurve.StartPoint
                        ptTR = offsetCurve.EndPoint

                        topCurve = offsetCurve
                    End If

                    If k = soThep2 - 1 Then
                        ptBL = offsetCurve.StartPoint
                        ptBR = offsetCurve.EndPoint
                    End If

                    Dim LTH As Double = Math.Round(offsetCurve.GetDistanceAtParameter(offsetCurve.EndParam) - 2 * cl.NorlazoVeThep, 0)
                    Dim CT As New SteelInfor With {
                        .Block = "TH.1",
                        .L2 = CStr(LTH),
                        .CauKien = cl.TenCK,
                        .SLA = cl.SoLuongCK * 1,
                        .SH = 1,
                        .DK = cl.DK1,
                        .SL1 = 1
                    }
                    If CT.IsNN Then CT.SaveTo(offsetCurve)
                    Call AddXdata(offsetCurve, "MIVELIA.MBD.TCT.MC", "")

                    btr.AppendEntity(offsetCurve)
                    tr.AddNewlyCreatedDBObject(offsetCurve, True)
                    offsetLines.Add(offsetCurve)
                End If
            Next

            ' Offset bản thành
            Dim offsetSide As DBObjectCollection = sourceCurve.GetOffsetCurves(direction * cl.B)
            ' The outline is offset by the full width B, so it lies beyond both bar groups, on its
            ' own layer.
            If offsetSide IsNot Nothing AndAlso offsetSide.Count > 0 Then
                Dim offsetCurve As Entity = CType(CType(offsetSide(0), Entity).Clone(), Entity)
                For Each o As DBObject In offsetSide
                    o.Dispose()
                Next
                offsetCurve.Layer = LA_BT()
                btr.AppendEntity(offsetCurve)
                tr.AddNewlyCreatedDBObject(offsetCurve, True)
            End If

            ' Transverse lines need at least two bar lines to run between.
            If offsetLines.Count >= 2 Then
                RaiLineVuongGoc(offsetLines(0), offsetLines(offsetLines.Count - 1), cl.adai, tr, btr, cl)
            End If

            ' Label numbers "1", "2" and "3" match the SH values given to group 1, group 2 and the
            ' transverse lines; %%c is the AutoCAD diameter symbol.
            Call KyHieuFaL1(ptTL.X, ptTL.Y, 150, 50, cl.SL1 & "%%c" & cl.DK1, "1", 0, 0)
            Call KyHieuFaR1(ptBR.X, ptBR.Y, -150, 50, cl.SL2 & "%%c" & cl.DK2, "2", 0, 0)

            'Ký hiệu RDai
            If topCurve IsNot Nothing Then
                ' The label sits at the middle parameter, which is the middle by length only on
                ' uniformly parameterized curves such as lines.
                Dim MidPars As Double = (topCurve.StartParam + topCurve.EndParam) / 2
                Dim MidPts As Point3d = topCurve.GetPointAtParameter(MidPars)
                Call KyHieuFaR(MidPts.X, MidPts.Y, 150, 0, "%%c" & cl.DKdai & "a" & cl.adai, "3", 0, 0, -1)
            End If

            Dim x1, y1, x2, y2 As Double
            Dim ptSC As Point3d = sourceCurve.StartPoint
            Dim ptEC As Point3d = sourceCurve.EndPoint
            Dim ext As Extents3d = sourceCurve.GeometricExtents
            Dim minPoint As Point3d = ext.MinPoint
            Dim maxPoint As Point3d = ext.MaxPoint
            ' The dimensions sit 300 units below and 300 units right of the source curve's
            ' extents, and they measure the X and Y spans between its end points.
            x2 = maxPoint.X + 300
            y2 = maxPoint.Y
            y1 = minPoint.Y - 300
            AddDimSXC(ptSC.X, y1, ptEC.X, y1, 0, y1 - 2 * kc2dim(), 0, 0, 0, 0)
            AddDimSXC(x2, ptSC.Y, x2, ptEC.Y, x2 + 2 * kc2dim(), 0, 90, 0, 0, 0)

            ' %%u underlines the title, which shows the member name and count.
            AddTextSXC(MidPointAB(ptSC, ptEC).X - 500, y1 - 600, "%%uCHI TIẾT DẦM " & cl.TenCK & " (SL:" & cl.SoLuongCK & ")", caochu_MD * 1.5, LA_TEXT_MC, 0.7, 0, 0, 0, False)

            ' 2 MC nằm ngoài
            Dim LDam As Double = sourceCurve.GetDistanceAtParameter(sourceCurve.EndParam)

            ' The first section is placed 1500 to the right of the vertical dimension line; the
            ' second is 5*H above it, which leaves room for the first section's height.
            Dim x01 As Double = x2 + 1500
            Dim y01 As Double = y1
            Call VeDamCong_MC(cl, LDam, x01, y01, True)

            Dim y02 As Double = y1 + 5 * cl.H
            Call VeDamCong_MC(cl, LDam, x01, y02, False)

            ' Commit comes last, so everything drawn for this curve is saved together.
            tr.Commit()

        End Using

    End Sub
    ''' <summary>
    ''' Walks o1 from its start in steps of spacing and draws a line from each station to the
    ''' nearest point on o2. Spacing must be positive or the loop never ends. For a length of 1000
    ''' and spacing of 200, the stations are 0 through 1000, which gives 6 lines.
    ''' </summary>
    Public Sub RaiLineVuongGoc(o1 As Curve, o2 As Curve, spacing As Double, tr As Transaction, btr As BlockTableRecord, cl As DamCong)
        Dim startDist As Double = 0.0
        Dim endDist1 As Double = o1.GetDistanceAtParameter(o1.EndParam)

        While startDist <= endDist1
            ' Lấy điểm trên o1 tại khoảng cách hiện tại
            Dim param1 As Double = o1.GetParameterAtDistance(startDist)
            Dim pt1 As Point3d = o1.GetPointAtParameter(param1)

            ' Tìm điểm gần nhất trên o2 tương ứng với pt1
            Dim param2 As Double = o2.GetParameterAtPoint(o2.GetClosestPointTo(pt1, False))
            ' Taking the parameter of the closest point and turning it back into a point yields
            ' that same closest point on o2.
            Dim pt2 As Point3d = o2.GetPointAtParameter(param2)

            ' Vẽ đường thẳng nối hai điểm
            Dim connectingLine As New Line(pt1, pt2)
            connectingLine.Layer = LA_TD()
            ' Colour index 256 is ByLayer, so the line takes the colour of its layer.
            connectingLine.ColorIndex = 256

            Dim LOfset As Double
            ' M depends on the bar diameter: 6 gives 50, 8 gives 60, 10 gives 80, and any other
            ' value gives 100.
            If cl.DKdai = 6 Then
                LOfset = 50
            ElseIf cl.DKdai = 8 Then
                LOfset = 60
            ElseIf cl.DKdai = 10 Then
                LOfset = 80
            Else
                LOfset = 100
            End If

            ' Each transverse line records a closed shape sized by the section: B and H each minus
            ' two covers.
            Dim CT As New SteelInfor With {
                .Block = "TH.14",
                .A = cl.adai,
                .L1 = cl.B - 2 * cl.NorlazoVeThep,
                .L2 = cl.H - 2 * cl.NorlazoVeThep,
                .M = LOfset,
                .CauKien = cl.TenCK,
                .SLA = cl.SoLuongCK * 1,
                .SH = 3,
                .DK = cl.DKdai,
                .SL1 = 1
            }
            If CT.IsNN Then CT.SaveTo(connectingLine)
            Call AddXdata(connectingLine, "MIVELIA.MBD.TCT.MC", "")

            ' Thêm đường vào block
            btr.AppendEntity(connectingLine)
            tr.AddNewlyCreatedDBObject(connectingLine, True)

            ' Tăng khoảng cách
            startDist += spacing
        End While
    End Sub

    ''' <summary>
    ''' Draws one cross-section with its origin at (x0, y0): the outline, break marks, bars,
    ''' dimensions, labels and a title. MC200 only changes the title.
    ''' </summary>
    Sub VeDamCong_MC(cl As DamCong, LDam As Double, x0 As Double, y0 As Double, MC200 As Boolean)
        Dim L11 As Double
        ' L11 is how far the side stubs at points 3, 4, 7 and 8 reach past the width B.
        L11 = 50
        'Hoành độ, tung độ của 10 điểm:
        ' Point 1
        Dim x1, y1 As Double
        x1 = 0
        y1 = 0
        ' Point 2
        Dim x2, y2 As Double
        x2 = x1
        y2 = cl.H - cl.Hs - cl.H1
        ' Point 3
        Dim x3, y3 As Double
        x3 = x1 - L11
        y3 = y2
        ' Point 4
        Dim x4, y4 As Double
        x4 = x3
        y4 = cl.H - cl.H1
        ' Point 5
        Dim x5, y5 As Double
        x5 = x2
        y5 = cl.H
        ' Point 6
        Dim x6, y6 As Double
        x6 = x1 + cl.B
        y6 = y5
        ' Point 7
        Dim x7, y7 As Double
        x7 = x6 + L11
        y7 = y6 - cl.H2
        ' Point 8
        Dim x8, y8 As Double
        x8 = x7
        y8 = cl.H - cl.Hs - cl.H2
        ' Point 9
        Dim x9, y9 As Double
        x9 = x6
        y9 = y8
        ' Point 10
        Dim x10, y10 As Double
        x10 = x9
        y10 = y1

        'Vẽ đa tuyến
        Call AddPlines(LA_BT, x0, y0, New Double() {x3, y3, x2, y2, x1, y1, x10, y10, x9, y9, x8, y8})
        ' The first polyline runs 3, 2, 1, 10, 9, 8; the second runs 4, (0, y4), 5, 6, (B, y7), 7.
        ' Together they trace the section, with the stub ends left open.
        Call AddPlines(LA_BT, x0, y0, New Double() {x4, y4, x5, y4, x5, y5, x6, y6, x6, y7, x7, y7})


        ' Nét cắt
        Call NetCatY(x3, y3, x4, y4, LA_KHAC, 10, x0, y0)
        ' Break marks close the open stub ends at 3–4 and 8–7.
        Call NetCatY(x8, y8, x7, y7, LA_KHAC, 10, x0, y0)


        'Hết phần đầu----------
        ' số lượng đai

        Dim soLuongDai As Double = Math.Round(LDam / cl.adai, 0) + 1

        ' The count uses .NET's default rounding to even, plus one: LDam 6100 with adai 200 gives
        ' 30.5, which rounds to 30, for 31.
        Call AddTH14(x0, y0, 0, 0, cl.B, cl.H, cl.NorlazoVeThep, cl.TenCK, cl.SoLuongCK, 3, cl.DKdai, soLuongDai, "MIVELIA.MBD.TCT.MB")

        ' PT moves the section bars 15 further in from the cover line.
        Dim PT As Double = 15
        ' Bar spacing is (B - 2*cover) / (SL1 - 1), the same as the plan layout. One bar makes it
        ' infinite, so the row is that one bar, set at mid-width as the plan layout sets it.
        Call AddTH9MC_Ar(x0 + If(cl.SL1 = 1, cl.B / 2, PT + cl.NorlazoVeThep), y0 + cl.H - cl.NorlazoVeThep - PT, cl.H - 2 * cl.NorlazoVeThep, LDam - 2 * cl.NorlazoVeThep, cl.H - 2 * cl.NorlazoVeThep, cl.B - 2 * (cl.NorlazoVeThep + PT), (cl.B - 2 * cl.NorlazoVeThep) / (cl.SL1 - 1), cl.TenCK, cl.SoLuongCK, 1, cl.DK1, 1, "MIVELIA.MBD.TCT.MC")    'SH=1, SV2=1
        ' The bottom row mirrors the top row but uses SL2, DK2 and height cover+PT.
        Call AddTH2MC_Ar(x0 + If(cl.SL2 = 1, cl.B / 2, PT + cl.NorlazoVeThep), y0 + cl.NorlazoVeThep + PT, LDam - 2 * cl.NorlazoVeThep, cl.B - 2 * (cl.NorlazoVeThep + PT), (cl.B - 2 * cl.NorlazoVeThep) / (cl.SL2 - 1), cl.TenCK, cl.SoLuongCK, 2, cl.DK2, 1, "MIVELIA.MBD.TCT.MC")  'SH=2, SV2=1

        ' The right-side pieces are stacked at 2 dimension gaps, and the overall height is at 3
        ' gaps.
        Call AddDimSXC(x8 + kc2dim(), y10, x8 + kc2dim(), y8, x8 + 2 * kc2dim(), 0, 90, x0, y0, 0)
        Call AddDimSXC(x8 + kc2dim(), y8, x7 + kc2dim(), y7, x8 + 2 * kc2dim(), 0, 90, x0, y0, 0)
        ' The top stub piece is drawn only when H2 is positive, because a zero H2 would give a
        ' zero-length dimension.
        If cl.H2 > 0 Then
            Call AddDimSXC(x7 + kc2dim(), y7, x7 + kc2dim(), y6, x8 + 2 * kc2dim(), 0, 90, x0, y0, 0)
        End If
        Call AddDimSXC(x8 + kc2dim(), y10, x7 + kc2dim(), y6, x8 + 3 * kc2dim(), 0, 90, x0, y0, 0)

        ' The bottom dimension spans the width B, between points 1 and 10.
        Call AddDimSXC(x1, y1 - kc2dim(), x10, y10 - kc2dim(), 0, y10 - 2 * kc2dim(), 0, x0, y0, 0)

        ' Both branches draw the same labels, so they differ only in the title text.
        If MC200 Then
            Call KyHieuFaR1(x6 - cl.NorlazoVeThep - PT, y6 - cl.NorlazoVeThep - PT, 150, 0, cl.SL1 & "%%c" & cl.DK1, "1", x0, y0)
            Call KyHieuFaL1(x1 + cl.NorlazoVeThep + PT, y1 + cl.NorlazoVeThep + PT, -150, 0, cl.SL2 & "%%c" & cl.DK2, "2", x0, y0)
            Call KyHieuFaL(x1 + cl.NorlazoVeThep, (y1 + y5) / 2, 0, 0, "%%c" & cl.DKdai & "a" & cl.adai, "3", x0, y0, -1)

            Call AddTextSXC(x1 - 200, y1 - 2 * kc2dim() - 3 * caochu_MD, "%%uMẶT CẮT 1-1", caochu_MD * 1.5, LA_TEXT_MC, 0.7, 0, x0, y0, False)
        Else
            Call KyHieuFaR1(x6 - cl.NorlazoVeThep - PT, y6 - cl.NorlazoVeThep - PT, 150, 0, cl.SL1 & "%%c" & cl.DK1, "1", x0, y0)
            Call KyHieuFaL1(x1 + cl.NorlazoVeThep + PT, y1 + cl.NorlazoVeThep + PT, -150, 0, cl.SL2 & "%%c" & cl.DK2, "2", x0, y0)
            ' This section labels the stirrup spacing as adai.
            Call KyHieuFaL(x1 + cl.NorlazoVeThep, (y1 + y5) / 2, 0, 0, "%%c" & cl.DKdai & "a" & cl.adai, "3", x0, y0, -1)

            Call AddTextSXC(x1 - 200, y1 - 2 * kc2dim() - 3 * caochu_MD, "%%uMẶT CẮT 2-2", caochu_MD * 1.5, LA_TEXT_MC, 0.7, 0, x0, y0, False)
        End If
    End Sub

End Module

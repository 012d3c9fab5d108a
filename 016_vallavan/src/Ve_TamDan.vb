' Draws a rectangular element in the active AutoCAD drawing: a plan view with rebar distribution
' lines, dimensions and labels, followed by a cross-section placed to its right.
' ChonRectang_Ve_TamDan takes the size from a rectangle the user picks and draws in place. buk
' builds the rectangle at the origin from Ltd and Btd and offsets it by a picked insertion point.
' Both lock the document, open a transaction and call Khoi_Tao_sxcad before VeMatCatTamDan, which
' then calls VeMatCatDan. Every helper receives local corner coordinates plus the x0/y0 offset
' separately.
Imports Microsoft.VisualBasic.FileIO
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors

Module Ve_TamDan
    ''' <summary>
    ''' Draws at a zero offset, so the picked corners are used as absolute drawing coordinates. The
    ''' VeTamDan instance is changed: Btd and Ltd are overwritten from the pick.
    ''' </summary>
    Sub ChonRectang_Ve_TamDan(ByVal cl As VeTamDan)
        Dim actv As New Active_main
        ' When Kiem_Tra_Ban_Quyen99 returns False, the dialog is shown and nothing is drawn.
        If actv.Kiem_Tra_Ban_Quyen99 = False Then
            Application.ShowModalDialog(actv)
            Exit Sub
        End If

        ' A Nothing result ends the command before any document lock or transaction is opened.
        Dim pts As List(Of Point3d) = mdl_vallavan.GetRectanglePoints()

        If pts Is Nothing Then Exit Sub

        ' Lấy tọa độ từng điểm
        Dim pt1 As Point3d = pts(0) ' Góc thứ nhất
        ' The corner order matches the one buk builds: pt1 is the base corner, pt2 lies above it,
        ' pt3 is diagonal to it and pt4 lies to its right.
        Dim pt2 As Point3d = pts(1) ' Góc thứ hai (truyền tạm)
        Dim pt3 As Point3d = pts(2) ' Góc thứ ba
        Dim pt4 As Point3d = pts(3) ' Góc thứ tư
        ' Btd and Ltd take their sign from that order; a rectangle 3000 wide and 1000 tall gives
        ' Btd = 3000 and Ltd = 1000.
        cl.Btd = pt4.X - pt1.X
        cl.Ltd = pt2.Y - pt1.Y
        ' Get the current document and database
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        ' The lock and transaction wrap every helper that writes entities; leaving the Using
        ' blocks without Commit discards the transaction's changes.
        Using doclock As DocumentLock = doc.LockDocument()
            ' Start a transaction
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                ' Called before any drawing, inside the transaction, in both entry points.
                Call mdl_setup_sxcad.Khoi_Tao_sxcad()
                ' The last two arguments are the x0/y0 offset; zero here because the corners are
                ' already absolute.
                VeMatCatTamDan(cl, pt1.X, pt1.Y, pt2.X, pt2.Y, pt3.X, pt3.Y, pt4.X, pt4.Y, 0, 0)
                ' Commit the transaction
                trans.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Places the element at a user-chosen point instead of tracing an existing rectangle; its size
    ''' comes from the Ltd and Btd already set on cl.
    ''' </summary>
    Sub buk(ByVal cl As VeTamDan)
        Dim actv As New Active_main
        If actv.Kiem_Tra_Ban_Quyen99 = False Then
            Application.ShowModalDialog(actv)
            Exit Sub
        End If
        Dim x1 As Double = 0
        Dim y1 As Double = 0
        ' The corners are built in the same order as in ChonRectang_Ve_TamDan: (0,0), (0,Ltd),
        ' (Btd,Ltd), (Btd,0).
        Dim x2, y2, x3, y3, x4, y4 As Double
        x2 = x1
        y2 = y1 + cl.Ltd
        x3 = x2 + cl.Btd
        y3 = y2
        x4 = x3
        y4 = y1
        ' Get the current document and database
        Dim doc As Document = Application.DocumentManager.MdiActiveDocument
        Dim db As Database = doc.Database
        Using doclock As DocumentLock = doc.LockDocument()
            ' Start a transaction
            Using trans As Transaction = db.TransactionManager.StartTransaction()
                Call mdl_setup_sxcad.Khoi_Tao_sxcad()
                ' The picked point is stored in mdl_ve.pt and later becomes the x0/y0 offset for
                ' the whole drawing.
                Call mdl_ve.ChonDiemChen(Point3d.Origin, mdl_ve.pt, {"Chọn vị trí đặt tấm đan..."})
                ' Exiting here leaves the transaction uncommitted, so anything it would have added
                ' is discarded.
                If SYS_GET_OUT2 = True Then Exit Sub
                VeMatCatTamDan(cl, x1, y1, x2, y2, x3, y3, x4, y4, mdl_ve.pt.X, mdl_ve.pt.Y)
                ' Commit the transaction
                trans.Commit()
            End Using
        End Using
    End Sub
    ''' <summary>
    ''' Draws the plan at offset (x0, y0). Every position is built from the four local corners, Btd
    ''' and Ltd. Dimension offsets and text heights scale with Tylebanve. Finishes by drawing the
    ''' section to the right.
    ''' </summary>
    Sub VeMatCatTamDan(ByVal cl As VeTamDan, ByVal x1 As Double, ByVal y1 As Double, _
                       ByVal x2 As Double, ByVal y2 As Double, ByVal x3 As Double, ByVal y3 As Double, ByVal x4 As Double, ByVal y4 As Double, _
                       ByVal x0 As Double, ByVal y0 As Double)
        ' t is passed to AddTH41s here and to AddTH41 in the section.
        Dim t As Double = cl.Htd + cl.NorlazoVeThep
        Dim BV_MC As Double = 150
        Dim uaa As Double = 50
        ' Example: Tylebanve = 20 gives uv = 100 as the dimension-line step and uc = 50 as the
        ' text height.
        Dim uv As Double = cl.Tylebanve * 5
        Dim uc As Double = cl.Tylebanve * 2.5

        ' Points uaa (50) to either side of the plan centre at mid-height; ymc and ymc2 are equal,
        ' so the pair spans 100 horizontally.
        Dim xmc1 As Double = x1 + 0.5 * cl.Btd - uaa
        Dim xmc2 As Double = x1 + 0.5 * cl.Btd + uaa
        Dim ymc As Double = y1 + 0.5 * cl.Ltd
        Dim ymc2 As Double = y1 + 0.5 * cl.Ltd
        ' The first corner is repeated at the end so the outline closes back on itself.
        AddPlines(LA_BT, x0, y0, {x1, y1, x2, y2, x3, y3, x4, y4, x1, y1})

        Dim slay As String

        Dim ahd8 As String
        Dim ahd10 As String
        Dim loaithep As String = "THEP-LOAI 1"
        ' Type codes map out of order: 0 becomes LOAI 1, 1 becomes LOAI 3 and 2 becomes LOAI 2;
        ' any other value keeps LOAI 1.
        If cl.chonLoaiThep = 0 Then
            loaithep = "THEP-LOAI 1"
        ElseIf cl.chonLoaiThep = 1 Then
            loaithep = "THEP-LOAI 3"
        ElseIf cl.chonLoaiThep = 2 Then
            loaithep = "THEP-LOAI 2"
        End If
        ' slay is passed with every ChenThepKhoangRai call, so one flag applies to all bar groups.
        If cl.ccoHienRaiThep = True Then
            slay = "ON"
        Else
            slay = "OFF"
        End If


        ' The first horizontal bar line sits at a quarter of Ltd and spans from the x1 edge to the
        ' x4 edge.
        Dim aPick1 As Point3d = New Point3d(x1 + x0, y1 + 0.25 * cl.Ltd + y0, 0)
        Dim aPick2 As Point3d = New Point3d(x4 + x0, y1 + 0.25 * cl.Ltd + y0, 0)
        Dim aPick1part2 As Point3d = New Point3d(x1 + x0, y1 + y0, 0)
        Dim aPick2part2 As Point3d = New Point3d(x1 + x0, y2 + y0, 0)
        Dim atpoint1 As Point3d
        Dim atpoint2 As Point3d
        Dim atpoint1part2 As Point3d
        Dim atpoint2part2 As Point3d


        ' Each end is passed through Polar toward the other end with NorlazoVeThep as the
        ' distance.
        Dim alineHr As Line = New Line(Polar(aPick1, aPick2, cl.NorlazoVeThep), Polar(aPick2, aPick1, cl.NorlazoVeThep))
        ' The range line for horizontal bars is the vertical x1 edge; for vertical bars further
        ' down it is the bottom edge.
        Dim alineHrPart2 As Line = New Line(aPick1part2, aPick2part2)
        ' Label text is diameter, "a", spacing; DKx = 8 and ax = 200 give "8a200".
        ahd8 = cl.DKx.ToString & "a" & cl.ax
        ' The trailing "1" is the mark number; the section labels its bottom bars with the same
        ' "1" and "2" marks.
        clsThepCoKhoangRai.ChenThepKhoangRai(alineHr, ahd8, cl.Mocthep, cl.Mocthep, alineHrPart2, cl.Tylebanve, slay, loaithep, 0, "1")


        ' The vertical bar line sits at a quarter of Btd and runs the full height from y1 to y2.
        atpoint1 = New Point3d(x1 + 0.25 * cl.Btd + x0, y1 + y0, 0)
        atpoint2 = New Point3d(x1 + 0.25 * cl.Btd + x0, y2 + y0, 0)
        atpoint1part2 = New Point3d(x1 + x0, y1 + y0, 0)
        atpoint2part2 = New Point3d(x4 + x0, y4 + y0, 0)

        Dim alineV As Line = New Line(Polar(atpoint1, atpoint2, cl.NorlazoVeThep), Polar(atpoint2, atpoint1, cl.NorlazoVeThep))
        Dim alineVPart2 As Line = New Line(atpoint1part2, atpoint2part2)

        ahd10 = cl.DKy.ToString & "a" & cl.ay
        clsThepCoKhoangRai.ChenThepKhoangRai(alineV, ahd10, cl.Mocthep, cl.Mocthep, alineVPart2, cl.Tylebanve, slay, loaithep, 0, "2")


        ' The second layer uses the three-quarter lines (0.75 of Ltd and Btd) with the DKxt/axt
        ' and DKyt/ayt values. It reuses the range lines of the first layer and takes marks 3 and
        ' 4.
        If cl.cco2lopthep = True Then
            Dim aPick1_2lop As Point3d = New Point3d(x1 + x0, y1 + 0.75 * cl.Ltd + y0, 0)
            Dim aPick2_2lop As Point3d = New Point3d(x4 + x0, y1 + 0.75 * cl.Ltd + y0, 0)
            Dim alineHr2lop As Line = New Line(Polar(aPick1_2lop, aPick2_2lop, cl.NorlazoVeThep), Polar(aPick2_2lop, aPick1_2lop, cl.NorlazoVeThep))
            ahd8 = cl.DKxt.ToString & "a" & cl.axt

            clsThepCoKhoangRai.ChenThepKhoangRai(alineHr2lop, ahd8, cl.Mocthep, cl.Mocthep, alineHrPart2, cl.Tylebanve, slay, loaithep, 0, "3")
            Dim atpoint1_2lop As Point3d = New Point3d(x1 + 0.75 * cl.Btd + x0, y1 + y0, 0)
            Dim atpoint2_2lop As Point3d = New Point3d(x1 + 0.75 * cl.Btd + x0, y2 + y0, 0)

            Dim alineV2lop As Line = New Line(Polar(atpoint1_2lop, atpoint2_2lop, cl.NorlazoVeThep), Polar(atpoint2_2lop, atpoint1_2lop, cl.NorlazoVeThep))
            ahd10 = cl.DKyt.ToString & "a" & cl.ayt
            clsThepCoKhoangRai.ChenThepKhoangRai(alineV2lop, ahd10, cl.Mocthep, cl.Mocthep, alineVPart2, cl.Tylebanve, slay, loaithep, 0, "4")
        End If
        If cl.ccomoccau = True Then
            ' The hook mark is "5" when a second layer has taken marks 3 and 4, and "3" otherwise.
            AddTH41s(x0, y0, 0, 0, t, BV_MC, uaa, cl.TenCK, cl.SoLuongCK, If(cl.cco2lopthep = True, "5", "3"), cl.DKmc, cl.SLmc, {xmc1, ymc, xmc2, ymc2})
            Dim atextmc As String = "Móc %%c" & cl.DKmc
            ' The leader starts at the plan centre (xmc1 + uaa), rises by 100 and 150, and places
            ' its text 5.5 × uc further right; "%%c" is the AutoCAD diameter symbol.
            VeCotMatCat.KyhieuThepXdata(xmc1 + uaa, ymc, xmc1 + uaa + 100, ymc + 150, xmc1 + uaa + 5.5 * uc, ymc + 150, atextmc, If(cl.cco2lopthep = True, "5", "3"), uc, x0, y0, Nothing)
        End If


        ' The first two dimensions split the bottom edge at its midpoint on a line at y1 − 2uv.
        ' The third spans the full width one step lower, at y1 − 3uv; for example, Btd 1000 with
        ' uv 100 gives 0–500 and 500–1000 at −200 and 0–1000 at −300.
        AddDimSXC(x1, y1 - uv, (x1 + x4) * 0.5, y1 - uv, 0, y1 - 2 * uv, 0, x0, y0, 0)
        AddDimSXC((x1 + x4) * 0.5, y1 - uv, x4, y1 - uv, 0, y1 - 2 * uv, 0, x0, y0, 0)
        AddDimSXC(x1, y1 - uv, x4, y1 - uv, 0, y1 - 3 * uv, 0, x0, y0, 0)

        ' Same scheme on the right side, rotated 90°: the two halves at x4 + 2uv and the full
        ' height at x4 + 3uv.
        AddDimSXC(x4 + uv, y4, x4 + uv, (y1 + y2) * 0.5, x4 + 2 * uv, 0, 90, x0, y0, 0)
        AddDimSXC(x4 + uv, (y1 + y2) * 0.5, x4 + uv, y3, x4 + 2 * uv, 0, 90, x0, y0, 0)
        AddDimSXC(x4 + uv, y4, x4 + uv, y3, x4 + 3 * uv, 0, 90, x0, y0, 0)


        ' Both markers are labelled "1" at the mid-height of the left and right edges, matching
        ' the "MẶT CẮT 1-1" title of the section.
        VeMC_Line_Text(New Point3d(x0, y0, 0), New Point3d(x1, (y1 + y2) * 0.5, 0), New Point3d(x2, y2, 0), 100, 100, "1")
        VeMC_Line_Text(New Point3d(x0, y0, 0), New Point3d(x4, (y1 + y2) * 0.5, 0), New Point3d(x3, y2, 0), 100, -200, "1")
        ' The title sits 3 × uc below the lowest dimension line.
        AddTextSXC((x1 + x4) * 0.5, y1 - 3 * uv - 3 * uc, "%%uMẶT BẰNG " & cl.TenCK & "(SL:" & cl.SoLuongCK & ")", uc, LA_TEXT_MC, 0.7, 0, x0, y0, True)
        ' The section origin is 1000 beyond the plan's right edge. Both x0 and x1 are added
        ' because either may carry the position, depending on which entry point was used.
        Call VeMatCatDan(cl, x0 + x1 + cl.Btd + 1000, y0 + y1)

    End Sub
    ''' <summary>
    ''' Draws the section as a rectangle Btd wide and Htd high in local coordinates from (0,0),
    ''' shifted by x0/y0. It adds the bar symbols for both directions, their labels, and the
    ''' optional hook and corner profiles.
    ''' </summary>
    Sub VeMatCatDan(ByVal cl As VeTamDan, ByVal x0 As Double, ByVal y0 As Double)
        Dim uv As Double = cl.Tylebanve * 5
        Dim uc As Double = cl.Tylebanve * 2.5
        Dim t As Double = cl.Htd + cl.NorlazoVeThep
        Dim BV_MC As Double = 150
        Dim uaa As Double = 50
        Dim uab, uac As Double
        Dim x0mc As Double = 0
        Dim y0mc As Double = 0

        Dim x1, y1, x2, y2, x3, y3, x4, y4 As Double
        x1 = x0mc
        y1 = y0mc
        x2 = x1
        y2 = y1 + cl.Htd
        x3 = x2 + cl.Btd
        y3 = y2
        x4 = x3
        y4 = y1
        ' The outline uses Htd as its height, while the plan's outline uses Ltd.
        AddPlines(LA_BT, x0, y0, {x1, y1, x2, y2, x3, y3, x4, y4, x1, y1})

        Dim aPick1, aPick2, aPick1Part2, aPick2Part2 As Point3d

        ' The bottom pick line is raised by the cover plus 10 above the bottom edge.
        aPick1 = New Point3d(x0 + x1, y0 + y1 + cl.NorlazoVeThep + 10, 0)
        aPick2 = New Point3d(x0 + x4, y0 + y4 + cl.NorlazoVeThep + 10, 0)

        aPick1Part2 = New Point3d(x0 + x2, y0 + y2, 0)
        aPick2Part2 = New Point3d(x0 + x4, y0 + y4, 0)

        ' Bar count is the number of spacings plus one. For example, Ltd 1000 with ax 200 gives 5
        ' + 1 = 6, and Ltd 1050 gives Ceiling(5.25) + 1 = 7.
        Dim slpl As Double = Math.Ceiling(cl.Ltd / cl.ax) + 1
        Dim slpb As Double = Math.Ceiling(cl.Btd / cl.ay) + 1
        ' aloaithep is later passed to Chen_Thep_Doc_Dai. Type codes 0, 1 and 2 set it to 0, 3 and
        ' 1; for any other code it stays 1 and no bar of mark 1 is drawn.
        Dim aloaithep As Double = 1
        If cl.chonLoaiThep = 0 Then
            Call cls_ChenThep.Thep_Thang(aPick1Part2, aPick2Part2, cl.TenCK, cl.SoLuongCK, "1", cl.DKx, slpl, cl.NorlazoVeThep, 0, 1)
            aloaithep = 0
        ElseIf cl.chonLoaiThep = 1 Then
            Call cls_ChenThep.ChenThepDaiMoc(aPick1, aPick2, cl.TenCK, cl.SoLuongCK, "1", cl.DKx, slpl, cl.NorlazoVeThep, 0, 1)
            aloaithep = 3
        ElseIf cl.chonLoaiThep = 2 Then
            Call cls_ChenThep.Thep_HaiDauMoc(aPick1Part2, aPick2Part2, cl.TenCK, cl.SoLuongCK, "1", cl.DKx, slpl, cl.NorlazoVeThep, 0, 1)
            aloaithep = 1
        End If


        Dim p0, p1 As Point3d
        ' Both points are offset by the cover: p0 is taken from the top-left corner and p1 from
        ' the bottom-right corner, and both are raised by NorlazoVeThep.
        p0 = New Point3d(x0 + x2 + cl.NorlazoVeThep, y0 + y2 + cl.NorlazoVeThep, 0)
        p1 = New Point3d(x0 + x4 - cl.NorlazoVeThep, y0 + y4 + cl.NorlazoVeThep, 0)

        ' Passes the length Ltd and the height Htd, each reduced by twice the cover, together with
        ' the bar count slpb for mark 2.
        Call cls_ChenThep.Chen_Thep_Doc_Dai(p0, p1, cl.TenCK, "2", cl.SoLuongCK, cl.Ltd - 2 * cl.NorlazoVeThep, aloaithep, cl.DKy, 2, slpb, 0, cl.ay, 0, 0, 0, 0, 0, 0, cl.NorlazoVeThep, cl.Htd - 2 * cl.NorlazoVeThep, 10)

        ' The top layer mirrors the bottom one: its picks hang cover + 10 below the top edge and
        ' run from x3 back to x2. It uses marks 3 and 4 and counts from axt and ayt.
        If cl.cco2lopthep = True Then
            Dim aPick1t, aPick2t, aPick1Part2t, aPick2Part2t As Point3d

            aPick1t = New Point3d(x0 + x3, y0 + y3 - cl.NorlazoVeThep - 10, 0)
            aPick2t = New Point3d(x0 + x2, y0 + y2 - cl.NorlazoVeThep - 10, 0)

            aPick1Part2t = New Point3d(x0 + x4, y0 + y4, 0)
            aPick2Part2t = New Point3d(x0 + x2, y0 + y2, 0)
            Dim slplt As Double = Math.Ceiling(cl.Ltd / cl.axt) + 1
            Dim slpbt As Double = Math.Ceiling(cl.Btd / cl.ayt) + 1


            If cl.chonLoaiThep = 0 Then
                Call cls_ChenThep.Thep_Thang(aPick1Part2t, aPick2Part2t, cl.TenCK, cl.SoLuongCK, "3", cl.DKxt, slplt, cl.NorlazoVeThep, 0, 1)
                aloaithep = 0
            ElseIf cl.chonLoaiThep = 1 Then
                Call cls_ChenThep.ChenThepDaiMoc(aPick1t, aPick2t, cl.TenCK, cl.SoLuongCK, "3", cl.DKxt, slplt, cl.NorlazoVeThep, 0, 1)
                aloaithep = 3
            ElseIf cl.chonLoaiThep = 2 Then
                Call cls_ChenThep.Thep_HaiDauMoc(aPick1Part2t, aPick2Part2t, cl.TenCK, cl.SoLuongCK, "3", cl.DKxt, slplt, cl.NorlazoVeThep, 0, 1)
                aloaithep = 1
            End If

            Dim p0t, p1t As Point3d
            p0t = New Point3d(x0 + x3 - cl.NorlazoVeThep, y0 + y3 - cl.NorlazoVeThep, 0)
            p1t = New Point3d(x0 + x2 + cl.NorlazoVeThep, y0 + y2 - cl.NorlazoVeThep, 0)

            Call cls_ChenThep.Chen_Thep_Doc_Dai(p0t, p1t, cl.TenCK, "4", cl.SoLuongCK, cl.Ltd - 2 * cl.NorlazoVeThep, aloaithep, cl.DKyt, 2, slpbt, 0, cl.ayt, 0, 0, 0, 0, 0, 0, cl.NorlazoVeThep, cl.Htd - 2 * cl.NorlazoVeThep, 10)
        End If

        ' The dimension layout matches the plan's bottom dimensions; the right side gets only the
        ' full height Htd.
        AddDimSXC(x1, y1 - uv, x1 + 0.5 * cl.Btd, y1 - uv, 0, y1 - 2 * uv, 0, x0, y0, 0)
        AddDimSXC(x1 + 0.5 * cl.Btd, y1 - uv, x4, y1 - uv, 0, y1 - 2 * uv, 0, x0, y0, 0)
        AddDimSXC(x1, y1 - uv, x4, y1 - uv, 0, y1 - 3 * uv, 0, x0, y0, 0)

        AddDimSXC(x4 + uv, y4, x4 + uv, y3, x4 + 2 * uv, 0, 90, x0, y0, 0)

        AddTextSXC(x1 + 0.5 * cl.Btd, y1 - 3 * uv - 3 * uc, "%%uMẶT CẮT 1-1", uc, LA_TEXT_MC, 0.7, 0, x0, y0, True)

        ' x1Thep and x2thep are the cover-inset span of p0 and p1; y1Thep is the lower of their Y
        ' values.
        Dim x1Thep As Double = Math.Min(p0.X, p1.X)
        Dim x2thep As Double = Math.Max(p0.X, p1.X)
        Dim y1Thep As Double = Math.Min(p0.Y, p1.Y)

        ' ar1 reduces to DKy / 2; for example, DKy = 10 gives Ktime = 0.5 and ar1 = 5.
        Dim Ktime As Double = cl.DKy / 20
        Dim ar1 As Double = Ktime * 20 / 2
        ' abcThep is the number of spacings, and abaThep is the spacing evened out over the span.
        ' For example, a span of 950 with ay 200 gives Ceiling(4.75) = 5 spacings of 190.
        Dim abcThep As Double = Math.Ceiling((x2thep - x1Thep) / cl.ay)
        Dim abaThep As Double = 1 * (x2thep - x1Thep) / abcThep
        Dim p0cThep As New Point3d(x1Thep + abaThep, y1Thep + ar1, 0)
        ' abcThep cancels out, so the X value is x2thep − 75; the example span gives x0 + 975 − 75
        ' = x0 + 900.
        Dim p1cThep As New Point3d(x1Thep + abcThep * (x2thep - x1Thep) / abcThep - 75, y1Thep + ar1, 0)
        ' With two layers, the bottom labels use −150 and the top labels use +150, shifted up by
        ' Htd − 2 × cover − ar1. A single layer uses 200.
        If cl.cco2lopthep = True Then
            Call KyHieuFaL(p0cThep.X, p0cThep.Y, -150, 0, "%%c" & cl.DKy & "a" & cl.ay, "2", 0, 0, -1)
            Call KyHieuFaR(p1cThep.X, p1cThep.Y, -150, 0, "%%c" & cl.DKx & "a" & cl.ax, "1", 0, 0, -1)
            Call KyHieuFaL(p0cThep.X, p0cThep.Y + cl.Htd - 2 * cl.NorlazoVeThep - ar1, 150, 0, "%%c" & cl.DKyt & "a" & cl.ayt, "4", 0, 0, -1)
            Call KyHieuFaR(p1cThep.X, p1cThep.Y + cl.Htd - 2 * cl.NorlazoVeThep - ar1, 150, 0, "%%c" & cl.DKxt & "a" & cl.axt, "3", 0, 0, -1)
        Else
            Call KyHieuFaL(p0cThep.X, p0cThep.Y, 200, 0, "%%c" & cl.DKy & "a" & cl.ay, "2", 0, 0, -1)
            Call KyHieuFaR(p1cThep.X, p1cThep.Y, 200, 0, "%%c" & cl.DKx & "a" & cl.ax, "1", 0, 0, -1)
        End If

        If cl.ccomoccau = True Then
            ' The hook is placed uaa + BV_MC (200) left of centre at cover height; its label goes
            ' above the top edge at y2 + 2 × cover + uaa.
            Dim x_moc As Double = x1 + 0.5 * cl.Btd - uaa - BV_MC
            Dim y_moc As Double = y1 + cl.NorlazoVeThep
            AddTH41(x0, y0, x_moc, y_moc, t, BV_MC, uaa, cl.TenCK, cl.SoLuongCK, If(cl.cco2lopthep = True, "5", "3"), cl.DKmc, cl.SLmc, "MIVELIA.MBD.TCT.MD")
            Call KyHieuFaR(x1 + 0.5 * cl.Btd, y2 + 2 * cl.NorlazoVeThep + uaa, 250, 0, "Móc %%c" & cl.DKmc, If(cl.cco2lopthep = True, "5", "3"), x0, y0, -1)
        End If
        ' Get_Num supplies three values from tietDienV; uae and uaf are used as the two leg
        ' extents and uak as the thickness.
        If cl.ccoVgoc = True Then
            Dim uae As Double = Get_Num(cl.tietDienV, 1)
            Dim uaf As Double = Get_Num(cl.tietDienV, 2)
            Dim uak As Double = Get_Num(cl.tietDienV, 3)

            Dim arrayd As New ArrayList
            ' An L-shaped outline is drawn at the lower-left corner. For example, values 50, 50
            ' and 5 trace (0,0), (0,50), (5,50), (5,5), (50,5), (50,0) and close back at the
            ' start.
            arrayd.Add(New Point2d(x1 + x0, y1 + y0))
            arrayd.Add(New Point2d(x1 + x0, y1 + uaf + y0))
            arrayd.Add(New Point2d(x1 + uak + x0, y1 + uaf + y0))
            arrayd.Add(New Point2d(x1 + uak + x0, y1 + uak + y0))
            arrayd.Add(New Point2d(x1 + uae + x0, y1 + uak + y0))
            arrayd.Add(New Point2d(x1 + uae + x0, y1 + y0))
            arrayd.Add(New Point2d(x1 + x0, y1 + y0))
            Call Add_PLine2c(arrayd, LA_MC, -1)

            Dim arrayd_2 As New ArrayList
            ' Mirror of the left profile at the lower-right corner: every X extent is subtracted
            ' from x4.
            arrayd_2.Add(New Point2d(x4 + x0, y4 + y0))
            arrayd_2.Add(New Point2d(x4 + x0, y4 + uaf + y0))
            arrayd_2.Add(New Point2d(x4 - uak + x0, y4 + uaf + y0))
            arrayd_2.Add(New Point2d(x4 - uak + x0, y4 + uak + y0))
            arrayd_2.Add(New Point2d(x4 - uae + x0, y4 + uak + y0))
            arrayd_2.Add(New Point2d(x4 - uae + x0, y4 + y0))
            arrayd_2.Add(New Point2d(x4 + x0, y4 + y0))
            Call Add_PLine2c(arrayd_2, LA_MC, -1)
        End If


    End Sub
End Module

' Collects staircase dimensions for this form by letting the user pick a chain of points in the
' active AutoCAD drawing and writing the rounded X or Y distances between them into the form's
' text boxes. Each thang_loaiN_DaiXY routine hides the form, asks for its points one after
' another, converts each pick from the current UCS to world coordinates, echoes it on the command
' line, and only after the last pick fills the Thang_* text boxes. A cancelled or failed prompt at
' any step restores the form and leaves every text box untouched. Two small event handlers at the
' end forward a button click to molDRAW_ORG2.View_AutoCAD and open a link from a LinkLabel.
Imports System.Math

Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Runtime


Partial Public Class main_thang
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Picks 13 points: P1..P4 give three vertical steps (L1..L3, each the Y rise from one pick to
    ''' the next), P4..P7 give three horizontal runs (B1..B3), P8 and P9 give L22, and P10..P13 give
    ''' three heights (H1..H3). P4 is shared by the L and B chains, so the user clicks it once and
    ''' it ends one chain and starts the next. P9 to P10 is never measured, so the cursor may jump
    ''' freely there.
    ''' </summary>
    Sub thang_loai2_DaiXY()
        ' Always works on whichever drawing is active when the routine runs; the editor taken from
        ' it issues every prompt and message below.
        Dim doc1 As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed1 As Editor = doc1.Editor


        ' GetPoint returns points in the current UCS; this matrix, read once before any prompt,
        ' maps them to world coordinates. If the user changes the UCS mid-sequence, later picks
        ' are still converted with this original matrix.
        Dim userCoordinateSystem As Autodesk.AutoCAD.Geometry.Matrix3d = ed1.CurrentUserCoordinateSystem
        '' BIEN LUU DIEM KHI PICK
        Dim kqh As PromptPointResult
        ' One options object and one result variable are reused for every prompt; kqh always holds
        ' the latest raw UCS pick, which the next prompt needs as its base point.
        Dim oph As PromptPointOptions

        '-----------------------------------
        Me.Hide()
        '---------------P1
        oph = New PromptPointOptions(vbLf + "Chọn điểm P1")
        ' Blocks until the user picks, types a point, or cancels; the form is hidden at this
        ' moment so the drawing is free to click.
        kqh = ed1.GetPoint(oph)
        ' Esc, an empty Enter or any other non-OK status abandons the whole sequence: the form is
        ' shown again and the routine returns before any text box is written, so earlier values
        ' stay as they were.
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        ' Stored in world coordinates, so every difference below is a world X or Y distance even
        ' when the UCS is rotated. With the identity UCS the point passes through unchanged.
        Dim p1 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ' Echoes the world point so the user can check each pick on the command line while the
        ' form is hidden.
        ed1.WriteMessage(vbLf + "P1=" + p1.ToString())
        '---diem 2 
        oph = New PromptPointOptions(vbLf + "Chọn điểm P2")
        ' Uses the previous raw pick, still in UCS form as GetPoint expects, so AutoCAD draws a
        ' rubber-band line from the last point while the user picks this one. Setting BasePoint
        ' also turns that line on in the prompt.
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p2 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P2=" + p2.ToString())
        '--------diem 3
        oph = New PromptPointOptions(vbLf + "Chọn điểm P3")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p3 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P3=" + p3.ToString())
        '---------diem 4
        oph = New PromptPointOptions(vbLf + "Chọn điểm P4")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p4 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P4=" + p4.ToString())

        '---------diem 5
        oph = New PromptPointOptions(vbLf + "Chọn điểm P5")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p5 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P5=" + p5.ToString())
        '---------diem 6
        oph = New PromptPointOptions(vbLf + "Chọn điểm P6")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p6 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P6=" + p6.ToString())

        '---------diem 7
        oph = New PromptPointOptions(vbLf + "Chọn điểm P7")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p7 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P7=" + p7.ToString())

        '---------diem 8-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P8")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p8 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P8=" + p8.ToString())
        '---------diem 9-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P9")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p9 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P9=" + p9.ToString())
        '---------diem 10-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P10")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p10 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P10=" + p10.ToString())

        '---------diem 11-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P11")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p11 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P11=" + p11.ToString())

        '---------diem 12-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P12")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p12 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P12=" + p12.ToString())

        '---------diem 13-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P13")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p13 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P13=" + p13.ToString())

        ' Signed difference: if P2 is picked below P1 the box gets a negative number. Math.Round
        ' with 0 digits uses round-half-to-even, so a rise of 150.5 becomes "150" and 151.5
        ' becomes "152"; ToString then formats with the current culture.
        Thang_L1.Text = Math.Round(p2.Y - p1.Y, 0).ToString
        Thang_L2.Text = Math.Round(p3.Y - p2.Y, 0).ToString
        Thang_L3.Text = Math.Round(p4.Y - p3.Y, 0).ToString

        ' The B values switch to X differences, measured left to right: P4.X = 1000 and P5.X =
        ' 1280.6 give B1 = "281".
        Thang_B1.Text = Math.Round(p5.X - p4.X, 0).ToString
        Thang_B2.Text = Math.Round(p6.X - p5.X, 0).ToString
        Thang_B3.Text = Math.Round(p7.X - p6.X, 0).ToString

        ' Subtraction order is reversed here, first point minus second, so L22 is positive when P9
        ' lies below P8: P8.Y = 2400 and P9.Y = 900 give "1500".
        Thang_L22.Text = Math.Round(p8.Y - p9.Y, 0).ToString

        ' H1..H3 follow the same upward convention as L1..L3, each later pick's Y minus the
        ' earlier one.
        Thang_H1.Text = Math.Round(p11.Y - p10.Y, 0).ToString
        Thang_H2.Text = Math.Round(p12.Y - p11.Y, 0).ToString
        Thang_H3.Text = Math.Round(p13.Y - p12.Y, 0).ToString
        '-----------------------------------------------------
        Me.Show()

    End Sub

    ''' <summary>
    ''' Same pick-and-measure pattern with 11 points. L1..L3 come from P1..P4 and B1..B3 from P4..P7
    ''' as before; H1 and H2 are the Y rises P9 to P10 and P10 to P11. L22 and H3 are not written,
    ''' so they keep whatever the form already held.
    ''' </summary>
    Sub thang_loai4_DaiXY()
        Dim doc1 As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed1 As Editor = doc1.Editor


        ' Captured before the first prompt; every later conversion in this routine uses it.
        Dim userCoordinateSystem As Autodesk.AutoCAD.Geometry.Matrix3d = ed1.CurrentUserCoordinateSystem
        '' BIEN LUU DIEM KHI PICK
        Dim kqh As PromptPointResult
        Dim oph As PromptPointOptions

        '-----------------------------------
        Me.Hide()
        '---------------P1
        oph = New PromptPointOptions(vbLf + "Chọn điểm P1")
        kqh = ed1.GetPoint(oph)
        ' Any non-OK status returns right away with the form restored; no text box is changed by a
        ' partial sequence.
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p1 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P1=" + p1.ToString())
        '---diem 2 
        oph = New PromptPointOptions(vbLf + "Chọn điểm P2")
        ' Chaining each prompt to the previous raw pick keeps the rubber-band line running from
        ' point to point through all 11 picks.
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p2 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P2=" + p2.ToString())
        '--------diem 3
        oph = New PromptPointOptions(vbLf + "Chọn điểm P3")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p3 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P3=" + p3.ToString())
        '---------diem 4
        oph = New PromptPointOptions(vbLf + "Chọn điểm P4")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p4 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P4=" + p4.ToString())

        '---------diem 5
        oph = New PromptPointOptions(vbLf + "Chọn điểm P5")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p5 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P5=" + p5.ToString())
        '---------diem 6
        oph = New PromptPointOptions(vbLf + "Chọn điểm P6")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p6 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P6=" + p6.ToString())

        '---------diem 7
        oph = New PromptPointOptions(vbLf + "Chọn điểm P7")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p7 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P7=" + p7.ToString())

        '---------diem 8-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P8")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p8 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P8=" + p8.ToString())
        '---------diem 9-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P9")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p9 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P9=" + p9.ToString())
        '---------diem 10-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P10")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p10 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P10=" + p10.ToString())

        '---------diem 11-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P11")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p11 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P11=" + p11.ToString())

        ' These three lines are identical to the first routine, so the L values mean the same
        ' vertical steps for every stair type.
        Thang_L1.Text = Math.Round(p2.Y - p1.Y, 0).ToString
        Thang_L2.Text = Math.Round(p3.Y - p2.Y, 0).ToString
        Thang_L3.Text = Math.Round(p4.Y - p3.Y, 0).ToString

        Thang_B1.Text = Math.Round(p5.X - p4.X, 0).ToString
        Thang_B2.Text = Math.Round(p6.X - p5.X, 0).ToString
        Thang_B3.Text = Math.Round(p7.X - p6.X, 0).ToString

        ' The heights start at P9 here, unlike the 13-point routines which start them at P10: P9.Y
        ' = 0, P10.Y = 175 and P11.Y = 350 give H1 = "175" and H2 = "175".
        Thang_H1.Text = Math.Round(p10.Y - p9.Y, 0).ToString
        Thang_H2.Text = Math.Round(p11.Y - p10.Y, 0).ToString

        '-----------------------------------------------------
        Me.Show()

    End Sub

    ''' <summary>
    ''' Picks 11 points like the previous routine but assigns them differently: P8 and P9 give L22,
    ''' and only one height, H1, comes from P10 to P11. L2 and L3, B1..B3 follow the shared layout,
    ''' while H2 and H3 are left untouched.
    ''' </summary>
    Sub thang_loai5_DaiXY()
        Dim doc1 As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed1 As Editor = doc1.Editor


        ' Converts UCS picks to world coordinates for the whole sequence.
        Dim userCoordinateSystem As Autodesk.AutoCAD.Geometry.Matrix3d = ed1.CurrentUserCoordinateSystem
        '' BIEN LUU DIEM KHI PICK
        Dim kqh As PromptPointResult
        Dim oph As PromptPointOptions

        '-----------------------------------
        Me.Hide()
        '---------------P1
        oph = New PromptPointOptions(vbLf + "Chọn điểm P1")
        kqh = ed1.GetPoint(oph)
        ' A cancel at any of the 11 prompts restores the form without writing results.
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p1 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P1=" + p1.ToString())
        '---diem 2 
        oph = New PromptPointOptions(vbLf + "Chọn điểm P2")
        ' The base point carries over from the previous pick, so the user sees a line from the
        ' last point to the cursor.
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p2 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P2=" + p2.ToString())
        '--------diem 3
        oph = New PromptPointOptions(vbLf + "Chọn điểm P3")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p3 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P3=" + p3.ToString())
        '---------diem 4
        oph = New PromptPointOptions(vbLf + "Chọn điểm P4")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p4 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P4=" + p4.ToString())

        '---------diem 5
        oph = New PromptPointOptions(vbLf + "Chọn điểm P5")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p5 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P5=" + p5.ToString())
        '---------diem 6
        oph = New PromptPointOptions(vbLf + "Chọn điểm P6")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p6 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P6=" + p6.ToString())

        '---------diem 7
        oph = New PromptPointOptions(vbLf + "Chọn điểm P7")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p7 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P7=" + p7.ToString())

        '---------diem 8-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P8")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p8 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P8=" + p8.ToString())
        '---------diem 9-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P9")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p9 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P9=" + p9.ToString())
        '---------diem 10-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P10")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p10 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P10=" + p10.ToString())

        '---------diem 11-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P11")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p11 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P11=" + p11.ToString())

        Thang_L1.Text = Math.Round(p2.Y - p1.Y, 0).ToString
        Thang_L2.Text = Math.Round(p3.Y - p2.Y, 0).ToString
        Thang_L3.Text = Math.Round(p4.Y - p3.Y, 0).ToString

        Thang_B1.Text = Math.Round(p5.X - p4.X, 0).ToString
        Thang_B2.Text = Math.Round(p6.X - p5.X, 0).ToString
        Thang_B3.Text = Math.Round(p7.X - p6.X, 0).ToString

        ' Same reversed order as the first routine: positive when the second pick is lower.
        Thang_L22.Text = Math.Round(p8.Y - p9.Y, 0).ToString

        ' The single height is the rise from P10 to P11; with P10.Y = 3000 and P11.Y = 3162.5 it
        ' shows "162", since .5 rounds to the even neighbour.
        Thang_H1.Text = Math.Round(p11.Y - p10.Y, 0).ToString

        '-----------------------------------------------------
        Me.Show()

    End Sub

    ''' <summary>
    ''' Picks 13 points with the same L, B and L22 layout as the first routine. The heights differ:
    ''' H1 is the rise from P10 to P11 and H3 the rise from P11 to P12, while H2 is left as it was.
    ''' P13 is still prompted for, so the user must pick or cancel a thirteenth point before any box
    ''' is filled.
    ''' </summary>
    Sub thang_loai6_DaiXY()
        Dim doc1 As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed1 As Editor = doc1.Editor


        ' The UCS matrix is read once and applied to all 13 picks.
        Dim userCoordinateSystem As Autodesk.AutoCAD.Geometry.Matrix3d = ed1.CurrentUserCoordinateSystem
        '' BIEN LUU DIEM KHI PICK
        Dim kqh As PromptPointResult
        Dim oph As PromptPointOptions

        '-----------------------------------
        Me.Hide()
        '---------------P1
        oph = New PromptPointOptions(vbLf + "Chọn điểm P1")
        kqh = ed1.GetPoint(oph)
        ' Returning here after Me.Show keeps the all-or-nothing rule: nothing is written unless
        ' every prompt returns OK.
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p1 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P1=" + p1.ToString())
        '---diem 2 
        oph = New PromptPointOptions(vbLf + "Chọn điểm P2")
        ' Each prompt anchors its rubber-band line on the previous UCS pick.
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p2 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P2=" + p2.ToString())
        '--------diem 3
        oph = New PromptPointOptions(vbLf + "Chọn điểm P3")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p3 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P3=" + p3.ToString())
        '---------diem 4
        oph = New PromptPointOptions(vbLf + "Chọn điểm P4")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p4 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P4=" + p4.ToString())

        '---------diem 5
        oph = New PromptPointOptions(vbLf + "Chọn điểm P5")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p5 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P5=" + p5.ToString())
        '---------diem 6
        oph = New PromptPointOptions(vbLf + "Chọn điểm P6")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p6 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P6=" + p6.ToString())

        '---------diem 7
        oph = New PromptPointOptions(vbLf + "Chọn điểm P7")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p7 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P7=" + p7.ToString())

        '---------diem 8-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P8")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p8 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P8=" + p8.ToString())
        '---------diem 9-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P9")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p9 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P9=" + p9.ToString())
        '---------diem 10-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P10")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p10 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P10=" + p10.ToString())

        '---------diem 11-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P11")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p11 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P11=" + p11.ToString())

        '---------diem 12-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P12")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p12 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P12=" + p12.ToString())

        '---------diem 13-----------MOI-------------------------------
        oph = New PromptPointOptions(vbLf + "Chọn điểm P13")
        oph.BasePoint = kqh.Value
        kqh = ed1.GetPoint(oph)
        If kqh.Status <> PromptStatus.OK Then
            Me.Show()
            Return
        End If
        Dim p13 As Point3d = kqh.Value.TransformBy(userCoordinateSystem)
        ed1.WriteMessage(vbLf + "P13=" + p13.ToString())

        Thang_L1.Text = Math.Round(p2.Y - p1.Y, 0).ToString
        Thang_L2.Text = Math.Round(p3.Y - p2.Y, 0).ToString
        Thang_L3.Text = Math.Round(p4.Y - p3.Y, 0).ToString

        Thang_B1.Text = Math.Round(p5.X - p4.X, 0).ToString
        Thang_B2.Text = Math.Round(p6.X - p5.X, 0).ToString
        Thang_B3.Text = Math.Round(p7.X - p6.X, 0).ToString

        ' First minus second, as in the other routines that fill L22.
        Thang_L22.Text = Math.Round(p8.Y - p9.Y, 0).ToString

        ' H1 and H3 are consecutive rises sharing P11: P10.Y = 0, P11.Y = 160, P12.Y = 330 give H1
        ' = "160" and H3 = "170".
        Thang_H1.Text = Math.Round(p11.Y - p10.Y, 0).ToString
        Thang_H3.Text = Math.Round(p12.Y - p11.Y, 0).ToString
        '-----------------------------------------------------
        Me.Show()

    End Sub
    ''' <summary>
    ''' Button handler that only forwards to molDRAW_ORG2.View_AutoCAD with no arguments; it does
    ''' not hide or show this form itself.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
        ''''' USER VIEW TO VIEW ON AUTOCAD
        Call molDRAW_ORG2.View_AutoCAD()
        ''''''
    End Sub

    ''' <summary>
    ''' Handles a click on the link label by flagging it visited and handing a fixed address to
    ''' Process.Start.
    ''' </summary>
    Private Sub LinkLabel111_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel111.LinkClicked
        ' Setting LinkVisited makes the label draw in its visited-link colour from now on, before
        ' the process is started.
        Me.LinkLabel111.LinkVisited = True
        ' Navigate to a URL.
        System.Diagnostics.Process.Start("https://www.youtube.com/playlist?list=PLAYLIST_ID")


    End Sub

End Class

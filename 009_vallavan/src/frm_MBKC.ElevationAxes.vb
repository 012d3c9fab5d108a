' Draws two side-by-side elevation grids in the active drawing from the three list views: one
' spanning the X axes, placed at pt.X, and one spanning the Y axes, placed 10000 to the right of
' the X extent. Both have their base 10000 above the plan's Y extent. Column 2 of each row is read
' as an offset from the first axis or level, so the last row gives the total length, width or
' height. Level rows produce horizontal axis lines, stacked dimensions, level markers and floor
' labels on both elevations. X and Y rows produce vertical axis lines, dimensions and labelled
' axis bubbles beneath their own elevation.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Application

Partial Public Class frm_MBKC
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Needs at least one level row; with errors resumed, any bad row or failed call is passed over
    ''' and drawing continues with the next statement.
    ''' </summary>
    Public Sub Drawwing_Axis1()
        If Liv_H.Items.Count = 0 Then Exit Sub
        On Error Resume Next
        ' Assigning the parsed Double to Int32 rounds to nearest, half to even, so 12000.5 becomes
        ' 12000.
        Dim chieudai As Int32 = Double.Parse(Liv_X.Items.Item(Liv_X.Items.Count - 1).SubItems(2).Text.ToString)
        Dim chieurong As Int32 = Double.Parse(Liv_Y.Items.Item(Liv_Y.Items.Count - 1).SubItems(2).Text.ToString)
        Dim h As Int32 = Double.Parse(Liv_H.Items.Item(Liv_H.Items.Count - 1).SubItems(2).Text.ToString)
        Dim X_min As Decimal = pt.X
        ' Example: pt at (0,0), a Y extent of 8000 and an X extent of 12000 put the X elevation's
        ' base at (0,18000) and the Y elevation's base at (22000,18000).
        Dim Y_min As Decimal = pt.Y + chieurong + 10000
        Dim X_max As Decimal = pt.X + chieudai + 10000
        Dim Y_max As Decimal = Y_min
        Dim i As Int32
        ' Axis lines overrun the grid by 700 at each end.
        Dim d As Int32 = 700
        For i = 0 To Liv_H.Items.Count - 1
            Dim ds As Int32 = Liv_H.Items.Item(i).SubItems(2).Text
            ' Each level line spans its elevation's full width plus the overrun, drawn once per
            ' elevation.
            mdl_ve.AddlineNetDut1(X_min - d, Y_min + ds, X_min + chieudai + d, Y_min + ds, "LA.TRUC", 30)
            mdl_ve.AddlineNetDut1(X_max - d, Y_max + ds, X_max + chieurong + d, Y_max + ds, "LA.TRUC", 30)
            ' Offsets from the grid edge: witness points at 1000, storey dimensions at 1800 and
            ' the overall dimension at 2600.
            Dim P1 As Int32 = 1000
            Dim P2 As Int32 = 800 + P1
            Dim P3 As Int32 = 1600 + P1
            ' The top level has no next level, so its marker and the overall height h come only
            ' from the i = 0 pass.
            If i < Liv_H.Items.Count - 1 Then
                Dim H1 As Decimal = Liv_H.Items.Item(i).SubItems(2).Text
                Dim H2 As Decimal = Liv_H.Items.Item(i + 1).SubItems(2).Text
                Dim da1 As Decimal = Liv_H.Items.Item(i).SubItems(2).Text
                AddDim_MBKC(X_min - P1, Y_min + H1, X_min - P1, Y_min + H2, X_min - P2, Y_min, 90)
                If i = 0 Then AddDim_MBKC(X_min - P1, Y_min, X_min - P1, Y_min + h, X_min - P3, Y_min, 90)
                AddDim_MBKC(X_min + P1 + chieudai, Y_min + H1, X_min + P1 + chieudai, Y_min + H2, X_min + P2 + chieudai, Y_min, 90)
                If i = 0 Then AddDim_MBKC(X_min + P1 + chieudai, Y_min, X_min + P1 + chieudai, Y_min + h, X_min + P3 + chieudai, Y_min, 90)
                ' CAODO1 is prepared before each insert. The marker sits 2600 beyond the
                ' elevation's edge, and its value text sits 450 further out and 250 above the
                ' level.
                KhoiTao("CAODO1")
                mdl_steel.Insert_Blog(New Point3d(P3 + chieudai + X_min, ds + Y_min, 0), "CAODO1")
                Addtext(P3 + chieudai + 450 + X_min, ds + 250 + Y_min, 250, da1, "LA.TEXT", 0.7)
                If i = 0 Then mdl_steel.Insert_Blog(New Point3d(P3 + chieudai + X_min, h + Y_min, 0), "CAODO1")
                If i = 0 Then Addtext(P3 + chieudai + 450 + X_min, h + 250 + Y_min, 250, h, "LA.TEXT", 0.7)
                AddDim_MBKC(X_max - P1, Y_min + H1, X_max - P1, Y_min + H2, X_max - P2, Y_min, 90)
                If i = 0 Then AddDim_MBKC(X_max - P1, Y_min, X_max - P1, Y_min + h, X_max - P3, Y_min, 90)
                AddDim_MBKC(X_max + P1 + chieurong, Y_min + H1, X_max + P1 + chieurong, Y_min + H2, X_max + P2 + chieurong, Y_min, 90)
                If i = 0 Then AddDim_MBKC(X_max + P1 + chieurong, Y_min, X_max + P1 + chieurong, Y_min + h, X_max + P3 + chieurong, Y_min, 90)
                KhoiTao("CAODO1")
                mdl_steel.Insert_Blog(New Point3d(P3 + chieurong + X_max, ds + Y_min, 0), "CAODO1")
                Addtext(P3 + chieurong + 450 + X_max, ds + 250 + Y_min, 250, da1, "LA.TEXT", 0.7)
                If i = 0 Then mdl_steel.Insert_Blog(New Point3d(P3 + chieurong + X_max, h + Y_min, 0), "CAODO1")
                If i = 0 Then Addtext(P3 + chieurong + 450 + X_max, h + 250 + Y_min, 250, h, "LA.TEXT", 0.7)
            End If
            ' The floor label uses the name and elevation of row i - 1 and sits 1680 above that
            ' elevation, for example at 5280 for a level at 3600.
            Dim TEXT11 As String = "TẦNG " & Liv_H.Items.Item(i - 1).SubItems(0).Text
            Dim Cao_do As Int32 = Liv_H.Items.Item(i - 1).SubItems(2).Text
            Addtext(X_min + P3 + 410 + chieudai, Y_min + Cao_do - 120 + 1800, 300, TEXT11, "LA.TEXT", 0.7)
            Addtext(X_max + P3 + 410 + chieurong, Y_max + Cao_do - 120 + 1800, 300, TEXT11, "LA.TEXT", 0.7)
        Next
        For i = 0 To Liv_X.Items.Count - 1
            Dim ddg As Int32 = Liv_X.Items.Item(i).SubItems(2).Text
            mdl_ve.AddlineNetDut1(X_min + ddg, Y_min - d, X_min + ddg, Y_min + h + d, "LA.TRUC", 30)
            Dim P1 As Int32 = 1000
            Dim P2 As Int32 = 800 + P1
            Dim P3 As Int32 = 1600 + P1
            If i < Liv_X.Items.Count - 1 Then
                Dim G1 As Decimal = Liv_X.Items.Item(i).SubItems(2).Text
                Dim G2 As Decimal = Liv_X.Items.Item(i + 1).SubItems(2).Text
                AddDim_MBKC(X_min + G1, Y_min - P1, X_min + G2, Y_min - P1, X_min, Y_min - P2, 0)
                If i = 0 Then AddDim_MBKC(X_min, Y_min - P1, X_min + chieudai, Y_min - P1, X_min, Y_min - P3, 0)
            End If
            ' TY2 is loaded from the template on every X row; the Y loop inserts it without
            ' loading it, so it relies on this call.
            Mat_Bang_Dam.NewProject("TY2", "Data\Template.dwg")
            Insert_Block1(ddg, -P3, "TY2", X_min, Y_min)
            Dim Text1 As String = Liv_X.Items.Item(i).SubItems(0).Text
            ' The axis name sits 610 below the bubble row at offset 2600, shifted 110 left of the
            ' axis.
            Addtext(X_min + ddg - 110, Y_min - P3 - 610, 300, Text1, "LA.TEXT", 0.7)
        Next
        ' Mirrors the X loop on the second elevation, using the Y offsets and the overall width
        ' chieurong.
        For i = 0 To Liv_Y.Items.Count - 1
            Dim dd As Int32 = Liv_Y.Items.Item(i).SubItems(2).Text
            mdl_ve.AddlineNetDut1(X_max + dd, Y_max - d, X_max + dd, Y_max + h + d, "LA.TRUC", 30)
            Dim P1 As Int32 = 1000
            Dim P2 As Int32 = 800 + P1
            Dim P3 As Int32 = 1600 + P1
            If i < Liv_Y.Items.Count - 1 Then
                Dim G1 As Decimal = Liv_Y.Items.Item(i).SubItems(2).Text
                Dim G2 As Decimal = Liv_Y.Items.Item(i + 1).SubItems(2).Text
                AddDim_MBKC(X_max + G1, Y_max - P1, X_max + G2, Y_max - P1, X_max, Y_max - P2, 0)
                If i = 0 Then AddDim_MBKC(X_max, Y_max - P1, X_max + chieurong, Y_max - P1, X_max, Y_max - P3, 0)
            End If
            Insert_Block1(dd, -P3, "TY2", X_max, Y_max)
            Dim Text1 As String = Liv_Y.Items.Item(i).SubItems(0).Text
            Addtext(X_max + dd - 110, Y_max - P3 - 610, 300, Text1, "LA.TEXT", 0.7)
        Next
    End Sub
End Class

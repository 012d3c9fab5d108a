' Draws a steel schedule table into the active drawing from the rows of ListView1. It places a
' header block, then for each row a row-frame block, a profile block and text cells, then a note
' and a closing line. Every block goes through the same pair of calls: KhoiTao copies its
' definition from the template drawing and Insert_Blog places and explodes it, so each block name
' must exist in that template. All positions are offsets from pt.X and pt.Y, with rows stepping
' 140 units downward. The remaining handlers open the strings held in the link fields or call
' View_AutoCAD.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports System.Windows.Forms
Partial Public Class Main_Steel
    Inherits System.Windows.Forms.Form

    Sub Steel_Statistics()
        '        On Error Resume Next
        Call KhoiTao("TIEUDETHEPHINH")
        Call mdl_steel.Insert_Blog(New Point3d(pt.X, pt.Y, 0), "TIEUDETHEPHINH")

        ' An empty list skips the loop, leaving only the header, the note and the closing line,
        ' which then falls at pt.Y itself.
        For k As Integer = 0 To ListView1.Items.Count - 1
            Ten_Cau_Kien = txtTenCauKien.Text
            ' Columns 0 and 2 to 6 are converted implicitly to Decimal, so their text must be
            ' numeric, while columns 1, 7 and 8 stay as text.
            Dim SoHieuU1 As Decimal = ListView1.Items(k).SubItems(0).Text
            Dim QuyCachH1 As String = ListView1.Items(k).SubItems(1).Text
            Dim TrongLuongMM1 As Decimal = ListView1.Items(k).SubItems(2).Text
            Dim ChieuDaiThanhH1 As Decimal = ListView1.Items(k).SubItems(3).Text
            Dim SoLuongThanhH1 As Decimal = ListView1.Items(k).SubItems(4).Text
            Dim SoLuongCauKienN1 As Decimal = ListView1.Items(k).SubItems(5).Text
            Dim TongChieuDaiI1 As Decimal = ListView1.Items(k).SubItems(6).Text
            Dim TrongLuongCKK1 As String = ListView1.Items(k).SubItems(7).Text
            Dim DienTichH1 As String = ListView1.Items(k).SubItems(8).Text

            ' Row pitch is 140: for k = 2 the row block goes to pt.Y - 280 and the row's text y
            ' goes to pt.Y - 370, which is 90 below the block origin.
            Dim i As Decimal = -140 * k
            ' insert block trống steel1
            Dim y As Decimal = k * -140 - 90

            Call KhoiTao("STEELLINE")
            Call mdl_steel.Insert_Blog(New Point3d(pt.X, pt.Y + i, 0), "STEELLINE")

            'STT
            Addtext(pt.X + 300, pt.Y + y, 40, SoHieuU1, "LA.TEXT", 0.7)

            'hỉnh hình
            Addtext(pt.X + 480, pt.Y + y, 40, QuyCachH1, "LA.TEXT", 0.7)

            ' The text of column 7 selects one of the blocks Steel1 to Steel12 by number, all
            ' placed at x offset 1430, and any value outside 1 to 12 falls back to Steel1.
            If TrongLuongCKK1 = 1 Then
                Call KhoiTao("Steel1")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel1")
            ElseIf TrongLuongCKK1 = 2 Then
                Call KhoiTao("Steel2")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel2")
            ElseIf TrongLuongCKK1 = 3 Then
                Call KhoiTao("Steel3")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel3")
            ElseIf TrongLuongCKK1 = 4 Then
                Call KhoiTao("Steel4")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel4")
            ElseIf TrongLuongCKK1 = 5 Then
                Call KhoiTao("Steel5")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel5")
            ElseIf TrongLuongCKK1 = 6 Then
                Call KhoiTao("Steel6")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel6")
            ElseIf TrongLuongCKK1 = 7 Then
                Call KhoiTao("Steel7")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel7")
            ElseIf TrongLuongCKK1 = 8 Then
                Call KhoiTao("Steel8")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel8")
            ElseIf TrongLuongCKK1 = 9 Then
                Call KhoiTao("Steel9")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel9")
            ElseIf TrongLuongCKK1 = 10 Then
                Call KhoiTao("Steel10")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel10")
            ElseIf TrongLuongCKK1 = 11 Then
                Call KhoiTao("Steel11")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel11")
            ElseIf TrongLuongCKK1 = 12 Then
                Call KhoiTao("Steel12")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel12")
            Else
                Call KhoiTao("Steel1")
                Call mdl_steel.Insert_Blog(New Point3d(pt.X + 1430, pt.Y + y, 0), "Steel1")
            End If

            ' Column 8 is drawn in lowercase at offset 970, while columns 2 to 6 follow at
            ' increasing x offsets from 1630 to 2530.
            Addtext(pt.X + 970, pt.Y + y, 40, StrConv(DienTichH1, VbStrConv.Lowercase), "LA.TEXT", 0.7)
            Addtext(pt.X + 1630, pt.Y + y, 40, TrongLuongMM1, "LA.TEXT", 0.7)
            Addtext(pt.X + 1860, pt.Y + y, 40, ChieuDaiThanhH1, "LA.TEXT", 0.7)
            Addtext(pt.X + 2080, pt.Y + y, 40, SoLuongThanhH1, "LA.TEXT", 0.7)
            Addtext(pt.X + 2280, pt.Y + y, 40, SoLuongCauKienN1, "LA.TEXT", 0.7)
            Addtext(pt.X + 2530, pt.Y + y, 40, TongChieuDaiI1, "LA.TEXT", 0.7)


        Next

        'ghi chú: 
        Dim sGhiChu As String = txtTenCauKien.Text
        ' The y argument depends on the row count n: for n = 3 it is (2 × -140 + 140) / 2 - 200 =
        ' -270.
        AddTextSXC(130, ((ListView1.Items.Count - 1) * -140 + 140) / 2 - 200, sGhiChu, 40, "LA.TEXT", 0.7, 90, pt.X, pt.Y)


        ' The closing line sits at pt.Y - 140n, one pitch below the last row block: for n = 3 it
        ' spans pt.X to pt.X + 2760 at pt.Y - 420.
        Addline(pt.X, pt.Y - (ListView1.Items.Count - 1) * 140 - 140, pt.X + 2760, pt.Y - (ListView1.Items.Count - 1) * 140 - 140, "LA.BT")


    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Call View_AutoCAD()
    End Sub

    Private Sub pic_vallaVan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_vallaVan.Click
        ' Process.Start hands the string in link_WB to the shell, which opens it with its default
        ' handler, and the three handlers below do the same with their own fields.
        System.Diagnostics.Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_facebook.Click
        System.Diagnostics.Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_zalo.Click
        System.Diagnostics.Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pic_youtube.Click
        System.Diagnostics.Process.Start(link_YTB)
    End Sub

End Class

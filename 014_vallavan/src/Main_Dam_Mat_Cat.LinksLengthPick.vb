' A partial form whose picture icons open links when clicked and grow by a tenth while hovered,
' plus a button that hides the form, lets the user pick two points in AutoCAD and writes their
' rounded distance into L_Dam. All four icons share the single initialSize field: MouseEnter
' stores the icon's size before growing it and MouseLeave restores that stored value, so each
' Leave must follow the Enter of the same icon.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry

Partial Public Class Main_Dam_Mat_Cat
    Inherits System.Windows.Forms.Form

#Region "Link kết nối"
    Private Sub pic_vallaVan_Click(sender As Object, e As EventArgs) Handles pic_vallaVan.Click
        ' Process.Start hands the link string to the shell, which opens it with the default
        ' handler for that kind of link.
        Process.Start(link_WB)
    End Sub

    Private Sub Pic_facebook_Click(sender As Object, e As EventArgs) Handles Pic_facebook.Click
        Process.Start(link_FB)
    End Sub

    Private Sub pic_zalo_Click(sender As Object, e As EventArgs) Handles pic_zalo.Click
        Process.Start(link_ZL)
    End Sub

    Private Sub pic_youtube_Click(sender As Object, e As EventArgs) Handles pic_youtube.Click
        Process.Start(link_YTB)
    End Sub

#End Region

#Region "HIỆU ỨNG ĐỘNG"

    Private Sub pic_vallaVan_MouseEnter(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseEnter
        ' The size is saved before growing so Leave can undo it exactly, e.g. 100x50 becomes
        ' 110x55 and then returns to 100x50.
        initialSize = pic_vallaVan.Size
        pic_vallaVan.Size += New Size(pic_vallaVan.Width * 0.1, pic_vallaVan.Height * 0.1)
    End Sub
    Private Sub pic_vallaVan_MouseLeave(sender As Object, e As EventArgs) Handles pic_vallaVan.MouseLeave
        pic_vallaVan.Size = initialSize
    End Sub



    Private Sub pic_zalo_MouseEnter(sender As Object, e As EventArgs) Handles pic_zalo.MouseEnter
        initialSize = pic_zalo.Size
        pic_zalo.Size += New Size(pic_zalo.Width * 0.1, pic_zalo.Height * 0.1)
    End Sub
    Private Sub pic_zalo_MouseLeave(sender As Object, e As EventArgs) Handles pic_zalo.MouseLeave
        pic_zalo.Size = initialSize
    End Sub


    Private Sub pic_youtube_MouseEnter(sender As Object, e As EventArgs) Handles pic_youtube.MouseEnter
        initialSize = pic_youtube.Size
        pic_youtube.Size += New Size(pic_youtube.Width * 0.1, pic_youtube.Height * 0.1)
    End Sub
    Private Sub pic_youtube_MouseLeave(sender As Object, e As EventArgs) Handles pic_youtube.MouseLeave
        pic_youtube.Size = initialSize
    End Sub


    Private Sub Pic_facebook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_facebook.MouseEnter
        initialSize = Pic_facebook.Size
        Pic_facebook.Size += New Size(Pic_facebook.Width * 0.1, Pic_facebook.Height * 0.1)
    End Sub
    Private Sub Pic_facebook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_facebook.MouseLeave
        Pic_facebook.Size = initialSize
    End Sub


#End Region


    Private Sub btn_lay_KT_Click(sender As Object, e As EventArgs) Handles btn_lay_KT.Click
        Lay_2Diem_DaiXY()
    End Sub

    Public Sub Lay_2Diem_DaiXY()

        Dim doc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument

        Dim ed As Editor = doc.Editor

        ' GetPoint returns points in the current UCS, so this UCS-to-world matrix turns P1 and P2
        ' into world coordinates before they are printed.
        Dim Trans As Matrix3d = ed.CurrentUserCoordinateSystem
        ' The form is hidden so the drawing can be picked; Show below runs on every path,
        ' including a cancelled pick.
        Me.Hide()
        Dim options As PromptPointOptions = New PromptPointOptions("" & vbLf & "Chọn điểm thứ nhất:")
        Dim resu As PromptPointResult = ed.GetPoint(options)
        If resu.Status = PromptStatus.OK Then
            Dim P1 As Point3d = resu.Value.TransformBy(Trans)
            ed.WriteMessage(vbLf & "P1=" + P1.ToString)

            options = New PromptPointOptions("" & vbLf & "Chọn điểm thứ hai:")
            ' The base point stays in UCS, like the prompt's own input, which draws a rubber-band
            ' line from the first point.
            options.BasePoint = resu.Value
            options.UseBasePoint = True
            resu = ed.GetPoint(options)
            If resu.Status = PromptStatus.OK Then
                Dim P2 As Point3d = resu.Value.TransformBy(Trans)
                ed.WriteMessage(vbLf & "P2=" + P2.ToString)

                ' Math.Round to zero digits rounds halves to even, so 1234.5 gives 1234 and 1235.5
                ' gives 1236.
                L_Dam.Text = (Math.Round(P1.DistanceTo(P2), 0)).ToString
            End If
        End If

        Me.Show()

    End Sub
End Class

' Lets the user measure a staircase by picking a chain of points in the drawing, then writes
' rounded coordinate differences into the form's dimension text boxes. It also handles the form's
' buttons that start drawing, 3D, view, delete, steel schedule and quantity commands, and the
' toolbar links that open in a browser. The three picking routines work the same way. Each hides
' the form and prompts for points one at a time, with the previous pick as the rubber-band base,
' and converts each point from UCS to WCS. Cancelling any prompt jumps straight to showing the
' form again, so the text boxes keep their old values.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports vallavan.Mat_Bang_Dam.EDs
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Runtime
Imports System.Math
Imports vallavan.Mat_Bang_Dam

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.GraphicsInterface
Imports AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application

Partial Public Class main_thang
    Inherits System.Windows.Forms.Form

    ' tsb_link_video is declared in the form's own designer part (016 main_thang.vb).

    Public Sub thang_loai4_DaiXY()

        ' Picks eleven points, P1 to P11, and fills eight boxes: L1 to L3 and H1 to H2 from Y
        ' differences and B1 to B3 from X differences. The form is shown again whether the user
        ' finishes or cancels.
        Dim _doc As Document = AcadApp.DocumentManager.MdiActiveDocument

        Dim _ed As Editor = _doc.Editor
        ' Despite its name, this holds the current UCS matrix. Applying it to a point from
        ' GetPoint, which is in UCS coordinates, gives the point in WCS, so the differences below
        ' are measured along world X and Y.
        Dim wcs As Matrix3d = _ed.CurrentUserCoordinateSystem


        ' Hide rather than Close keeps the form and its controls alive, so Show at the end can
        ' bring it back with the new values. Hiding also frees the drawing area for picking.
        Me.Hide()

        Dim promptPtOpt As New PromptPointOptions(vbLf & "Chọn điểm P1")

        Dim promptPtRes = _ed.GetPoint(promptPtOpt)
        ' Any status other than OK, such as Esc or an empty Enter, skips every later prompt and
        ' every text box update.
        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        ' The picked value is transformed once and kept in WCS. The untransformed
        ' promptPtRes.Value is still used as the next prompt's base point.
        Dim P1 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P1=" & P1.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P2")
        ' BasePoint is given in UCS, so it takes the raw pick rather than P1. This draws the
        ' rubber-band line from the point just picked. The same step repeats for every later
        ' prompt.
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P2 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P2=" & P2.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P3")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P3 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P3=" & P3.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P4")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P4 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P4=" & P4.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P5")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P5 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P5=" & P5.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P6")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P6 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P6=" & P6.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P7")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P7 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P7=" & P7.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P8")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P8 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P8=" & P8.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P9")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P9 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P9=" & P9.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P10")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P10 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P10=" & P10.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P11")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P11 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P11=" & P11.ToString)

        ' Each length is a signed difference, rounded to whole drawing units with Math.Round's
        ' default round-half-to-even. For example, P1.Y = 1200 and P2.Y = 3500.4 give "2300". A
        ' pick below the previous one gives a negative value, and 0.5 rounds to "0".
        Thang_L1.Text = Math.Round(P2.Y - P1.Y, 0).ToString
        Thang_L2.Text = Math.Round(P3.Y - P2.Y, 0).ToString
        Thang_L3.Text = Math.Round(P4.Y - P3.Y, 0).ToString
        ' The widths use X instead of Y. For example, P4.X = 500 and P5.X = 1700 give B1 = "1200".
        Thang_B1.Text = Math.Round(P5.X - P4.X, 0).ToString
        Thang_B2.Text = Math.Round(P6.X - P5.X, 0).ToString
        Thang_B3.Text = Math.Round(P7.X - P6.X, 0).ToString
        ' The heights start from P9. For example, P9.Y = 0, P10.Y = 1650 and P11.Y = 3300 give H1
        ' = "1650" and H2 = "1650".
        Thang_H1.Text = Math.Round(P10.Y - P9.Y, 0).ToString
        Thang_H2.Text = Math.Round(P11.Y - P10.Y, 0).ToString

' This label is reached both after a full run and from every cancelled prompt, so the form always
' reappears.
ShowForm:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Uses the same eleven-point sequence as thang_loai4_DaiXY. The boxes it fills differ from P8
    ''' on: L22 instead of H2, and H1 comes from P10 and P11.
    ''' </summary>
    Public Sub thang_loai5_DaiXY()

        Dim _doc As Document = AcadApp.DocumentManager.MdiActiveDocument

        Dim _ed As Editor = _doc.Editor
        Dim wcs As Matrix3d = _ed.CurrentUserCoordinateSystem


        Me.Hide()

        Dim promptPtOpt As New PromptPointOptions(vbLf & "Chọn điểm P1")

        Dim promptPtRes = _ed.GetPoint(promptPtOpt)
        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P1 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P1=" & P1.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P2")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P2 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P2=" & P2.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P3")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P3 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P3=" & P3.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P4")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P4 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P4=" & P4.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P5")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P5 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P5=" & P5.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P6")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P6 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P6=" & P6.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P7")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P7 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P7=" & P7.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P8")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P8 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P8=" & P8.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P9")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P9 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P9=" & P9.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P10")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P10 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P10=" & P10.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P11")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P11 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P11=" & P11.ToString)

        Thang_L1.Text = Math.Round(P2.Y - P1.Y, 0).ToString
        Thang_L2.Text = Math.Round(P3.Y - P2.Y, 0).ToString
        Thang_L3.Text = Math.Round(P4.Y - P3.Y, 0).ToString
        Thang_B1.Text = Math.Round(P5.X - P4.X, 0).ToString
        Thang_B2.Text = Math.Round(P6.X - P5.X, 0).ToString
        Thang_B3.Text = Math.Round(P7.X - P6.X, 0).ToString
        ' The order here is reversed compared with the other lengths (P8 minus P9). So L22 is
        ' positive when P9 lies below P8, for example P8.Y = 2000 and P9.Y = 800 give "1200".
        Thang_L22.Text = Math.Round(P8.Y - P9.Y, 0).ToString
        Thang_H1.Text = Math.Round(P11.Y - P10.Y, 0).ToString

ShowForm:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Extends the same flow to thirteen points, P1 to P13, and fills nine boxes, adding H3. If the
    ''' user cancels at any of the thirteen prompts, no box is changed.
    ''' </summary>
    Public Sub thang_loai6_DaiXY()

        Dim _doc As Document = AcadApp.DocumentManager.MdiActiveDocument

        Dim _ed As Editor = _doc.Editor
        Dim wcs As Matrix3d = _ed.CurrentUserCoordinateSystem


        Me.Hide()

        Dim promptPtOpt As New PromptPointOptions(vbLf & "Chọn điểm P1")

        Dim promptPtRes = _ed.GetPoint(promptPtOpt)
        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P1 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P1=" & P1.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P2")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P2 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P2=" & P2.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P3")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P3 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P3=" & P3.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P4")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P4 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P4=" & P4.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P5")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P5 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P5=" & P5.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P6")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P6 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P6=" & P6.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P7")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P7 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P7=" & P7.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P8")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P8 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P8=" & P8.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P9")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P9 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P9=" & P9.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P10")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P10 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P10=" & P10.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P11")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P11 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P11=" & P11.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P12")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P12 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P12=" & P12.ToString)

        promptPtOpt = New PromptPointOptions(vbLf & "Chọn điểm P13")
        promptPtOpt.BasePoint = promptPtRes.Value
        promptPtRes = _ed.GetPoint(promptPtOpt)

        If promptPtRes.Status <> PromptStatus.OK Then GoTo ShowForm
        Dim P13 As Point3d = promptPtRes.Value.TransformBy(wcs)
        _ed.WriteMessage(vbLf & "P13=" & P13.ToString)


        Thang_L1.Text = Math.Round(P2.Y - P1.Y, 0).ToString
        Thang_L2.Text = Math.Round(P3.Y - P2.Y, 0).ToString
        Thang_L3.Text = Math.Round(P4.Y - P3.Y, 0).ToString
        Thang_B1.Text = Math.Round(P5.X - P4.X, 0).ToString
        Thang_B2.Text = Math.Round(P6.X - P5.X, 0).ToString
        Thang_B3.Text = Math.Round(P7.X - P6.X, 0).ToString
        ' Like the fifth routine, L22 is taken as P8.Y minus P9.Y, so a P9 below P8 gives a
        ' positive length.
        Thang_L22.Text = Math.Round(P8.Y - P9.Y, 0).ToString
        Thang_H1.Text = Math.Round(P11.Y - P10.Y, 0).ToString
        ' H3 continues the height chain from P11 to P12. For example, P11.Y = 3300 and P12.Y =
        ' 4950 give "1650".
        Thang_H3.Text = Math.Round(P12.Y - P11.Y, 0).ToString

ShowForm:
        Me.Show()

    End Sub

    ''' <summary>
    ''' Runs the same action as the tsb_cad toolbar button.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Call molDRAW_ORG2.View_AutoCAD()
    End Sub

    Private Sub btn_thong_ke_thep_Click(sender As Object, e As EventArgs) Handles btn_thong_ke_thep.Click
        ' The form is hidden before the steel export runs and closed only after it and the drawing
        ' step both return.
        Me.Hide()
        Dim k = New TaoThepFrm()
        EDs.WriteLine("vallaVan | Thống kê thép", "")
        k.Xuat_Thong_ke_thep_da_gan()       'Thống kê thép trong bản vẽ
        ' Calls the other form's button handler directly with Nothing for sender and arguments, so
        ' that handler must not rely on either.
        k.bDraw_Click(Nothing, Nothing)
        Me.Close()
    End Sub

    Private Sub btn_3D_Click(sender As Object, e As EventArgs) Handles btn_3D.Click
        ' The form is closed before the 3D build starts, so the build runs with no form open.
        Me.Close()
        cmd3dThangBo.PRCMake3d_thang_bo_thang()
    End Sub

    Private Sub btn_view_Click(sender As Object, e As EventArgs) Handles btn_view.Click
        ' The form closes first, and any selection or command below runs without it.
        Me.Close()

        Dim ed As Editor = Curs.Editor

        ' Takes the pickfirst (implied) selection the user made before pressing the button, if
        ' there is one.
        Dim ssRes As PromptSelectionResult = ed.SelectImplied
        Dim enSSet As New List(Of ObjectId)

        Dim selectall As New List(Of ObjectId)
        ' With a pickfirst selection, its ids are only copied into a list here. The existing
        ' implied selection is left as it is for the view command.
        If ssRes.Status = PromptStatus.OK Then
            enSSet = ssRes.Value.GetObjectIds.ToList

        Else
            ' With no pickfirst selection, it selects all 3D solids and line-type entities that
            ' carry extended data registered under the listed application names. Group code -3
            ' marks extended data and 1001 an application name.
            selectall = Mat_Bang_Dam.EDs.SelectAll(ed, New Object() {0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.MBD.MongDonInfor.3DSOLID,MIVELIA.MBD.MongDonInfor.3DLINE"})
            If selectall.Any Then

                ' Makes the found entities the implied selection, but only when something matched.
                ' Otherwise there is nothing to zoom to.
                selectall.SetImpiled()
            End If
        End If
        ' Queues a view change: southwest isometric, current visual style, then a zoom on objects.
        ' The command runs asynchronously, so this handler returns before the view changes.
        EDs.RunCmdAsync(Nothing, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")
    End Sub

    Private Sub btn_top_Click(sender As Object, e As EventArgs) Handles btn_top.Click
        Me.Close()

        ' Queues a switch to the top view with the 2D wireframe visual style. Like the isometric
        ' button, it does not wait for the command to finish.
        EDs.RunCmdAsync(Nothing, "_-view _TOP _vscurrent _2d ")
    End Sub

    Private Sub btn_del_Click(sender As Object, e As EventArgs) Handles btn_del.Click
        Me.Close()
        ' Closes the form before deleting the generated solids, so the form is not left open over
        ' the changed drawing.
        MyCommands.Del3d_thang_bo_Solid()
    End Sub

    Private Sub tsb_zalo_Click(sender As Object, e As EventArgs) Handles tsb_zalo.Click
        ' This and the next link buttons each open a fixed link in the browser, and none of them
        ' closes or hides the form.
        OpenBrowser(link_ZL)
    End Sub

    Private Sub tsb_facebook_Click(sender As Object, e As EventArgs) Handles tsb_facebook.Click
        OpenBrowser(link_FB)
    End Sub

    Private Sub tsb_youtube_Click(sender As Object, e As EventArgs) Handles tsb_youtube.Click
        OpenBrowser(link_YTB)
    End Sub

    Private Sub tsb_web_Click(sender As Object, e As EventArgs) Handles tsb_web.Click
        OpenBrowser(link_WB)
    End Sub

    Private Sub TS_sl_excel_Click(sender As Object, e As EventArgs) Handles TS_sl_excel.Click
        OpenBrowser(link_htsale)
    End Sub

    Private Sub tsb_link_video_Click(sender As Object, e As EventArgs) Handles tsb_link_video.Click
        ' Marks the link as visited so it is drawn in the visited colour on later views.
        tsb_link_video.LinkVisited = True
        OpenBrowser(link_VCT)
    End Sub

    Private Sub tsb_cad_Click(sender As Object, e As EventArgs) Handles tsb_cad.Click
        ' Runs the same action as Button7.
        Call molDRAW_ORG2.View_AutoCAD()
    End Sub
    Private Sub bTKL_cad_Click(sender As Object, e As EventArgs) Handles bTKL_cad.Click
        Me.Close()
        Dim doc As Document = AcadApp.DocumentManager.MdiActiveDocument
        ' The trailing space acts as Enter. The command runs after this handler returns, with
        ' command echo turned off, and the form has already been closed.
        doc.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        ' Opens the video link for the quantity command without closing the form.
        OpenBrowser(link_Video_TKL)
    End Sub

End Class

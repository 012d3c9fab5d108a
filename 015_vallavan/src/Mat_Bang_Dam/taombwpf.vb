' Code-behind for a WPF panel that saves its text box values to the user's stored settings, edits
' a MongBang and sends it to MBSyncs.MCRSync, and runs AutoCAD view and drawing commands.
' ReadSteel fills the "Khac" boxes from a MongBang. Sync builds a new MongBang from those boxes,
' takes the heights from the stored settings, and clamps DWx before passing the object on. The
' left, middle and right buttons rewrite both offsets and then call Sync. The tally and export
' buttons only run after the check on Active_main passes.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.Remoting.Lifetime
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Newtonsoft.Json.Linq
Imports sxCAD2015_2024.acd.sxcad
Imports sxcad.Util

Namespace Mat_Bang_Dam
Public Class TaoMBWPF
    Public Property CurrentSteel As MongBang
    Public SelectedSet As New List(Of ObjectId)
    Public Sub New()
        InitializeComponent()
        ' Each box is loaded from the setting named after it, with its current text as the
        ' default. Every later edit is saved at once, so the stored settings always match the
        ' boxes.
        Dim tbs As New List(Of TextBox) From {tbTienTo, tbTienToKhac, tbChieuCao, tbRongGiang, BHx, BHy, tbH1, tbH2, tbHd, tbHdm}
        For Each tb In tbs
            tb.Text = GetSetting("SXCAD.MBD", "TaoMBWPF", tb.Name, tb.Text)
            AddHandler tb.TextChanged, Sub() SaveSetting("SXCAD.MBD", "TaoMBWPF", tb.Name, tb.Text)
        Next
    End Sub

    ''' <summary>
    ''' A MongBang assigned through ReadSteel before Loaded fires is replaced here.
    ''' </summary>
    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)
        CurrentSteel = New MongBang
    End Sub
    Sub ReadSteel(steel As MongBang)
        tbTienToKhac.Text = steel.Name
        tbKTKhac.Text = steel.B.ToString
        tbDxKhac.Text = steel.Dx.ToString
        tbWKhac.Text = steel.W.ToString
        tbDWxKhac.Text = steel.DWx.ToString

        CurrentSteel = steel
    End Sub
    Private Sub bApplyBeam_Click(sender As Object, e As RoutedEventArgs)
        Dim steel = MongBang.ReadColumn(tbTienTo.Text, tbRongGiang.Text, BHx.Text, BHy.Text, tbDxKhac.Text)
        DrawMBMBOffsets.VeMatbangDam(steel)
    End Sub

    Private Sub bSyncBeam_Click(sender As Object, e As RoutedEventArgs)
        Sync()
    End Sub
    Sub Sync()
        ' Sync needs a non-empty selection and both B and W greater than 1. Text that cannot be
        ' parsed becomes 0, so it blocks the sync.
        If SelectedSet.Count > 0 AndAlso Maths.CDouble(tbKTKhac.Text, 0) > 1 AndAlso Maths.CDouble(tbWKhac.Text, 0) > 1 Then
            Dim mong As New MongBang
            mong.Name = tbTienToKhac.Text
            mong.B = Maths.CDouble(tbKTKhac.Text, 0)
            mong.Dx = Maths.CDouble(tbDxKhac.Text, 0)
            mong.W = Maths.CDouble(tbWKhac.Text, 0)
            mong.DWx = Maths.CDouble(tbDWxKhac.Text, 0)
            ' The heights come from the stored settings rather than from the boxes. That works
            ' because every box edit is saved immediately.
            mong.Hd = Maths.CDouble(GetSetting("SXCAD.MBD", "TaoMBWPF", "tbHd", "750"), 750)
            mong.H1 = Maths.CDouble(GetSetting("SXCAD.MBD", "TaoMBWPF", "tbH1", "250"), 250)
            mong.H2 = Maths.CDouble(GetSetting("SXCAD.MBD", "TaoMBWPF", "tbH2", "250"), 250)
            mong.Hdm = Maths.CDouble(GetSetting("SXCAD.MBD", "TaoMBWPF", "tbHdm", "1000"), 1000)
            With mong
                ' d1 is the distance from Dx to the far edge of B. For example, B=400, Dx=100 and
                ' W=500, DWx=300 give d1=300, which is more than 200, so DWx becomes 200. Because
                ' 200 is not below Dx, the second check leaves it alone. The 0.00001 tolerance
                ' stops rounding noise from triggering a change.
                Dim d1 = .B - Maths.CDouble(.Dx, 0)
                If d1 > .W - .DWx + 0.00001 Then
                    .DWx = .W - d1
                    tbDWxKhac.Text = Math.Round(.DWx, 5).ToString
                End If
                If .DWx < .Dx Then
                    .DWx = .Dx
                    tbDWxKhac.Text = Math.Round(.DWx, 5).ToString
                End If
            End With
            MBSyncs.MCRSync(mong)
        End If
    End Sub

    Private Sub bThongKeDam_Click(sender As Object, e As RoutedEventArgs)
        Dim Dlg As Active_main = New Active_main

        ' When the check returns False, the dialog is shown instead and no tally runs.
        If Not Dlg.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
        Else
            TongHopMongs.TongHopMong(True)
        End If
    End Sub

    Private Sub bXuatThongKeDam_Click(sender As Object, e As RoutedEventArgs)
        Dim Dlg As Active_main = New Active_main

        If Not Dlg.Kiem_Tra_Ban_Quyen99 Then
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
        Else

            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            ' The trailing space submits the command.
            doc.SendStringToExecute("TKL_VALLAVAN ", True, False, False)
        End If
    End Sub
    Private Sub bTrai_Click(sender As Object, e As RoutedEventArgs)
        tbDWxKhac.Text = "0"
        tbDxKhac.Text = "0"
        Sync()
    End Sub
    Private Sub bGiua_Click(sender As Object, e As RoutedEventArgs)
        ' Sets both offsets to half their widths. For example, W=500 and B=400 give DWx=250 and
        ' Dx=200.
        tbDWxKhac.Text = Math.Round(Maths.CDouble(tbWKhac.Text, 0) * 0.5, 5).ToString
        tbDxKhac.Text = Math.Round(Maths.CDouble(tbKTKhac.Text, 0) * 0.5, 5).ToString
        Sync()
    End Sub
    Private Sub bPhai_Click(sender As Object, e As RoutedEventArgs)
        tbDWxKhac.Text = tbWKhac.Text
        tbDxKhac.Text = tbKTKhac.Text
        Sync()
    End Sub

    Private Sub ISOVIEW_Click(sender As Object, e As RoutedEventArgs)
        Dim ed = Curs.Editor
        ' The pickfirst selection is used if there is one. Otherwise, matching entities that carry
        ' the given XData application names are selected and made the implied selection before the
        ' view command runs.
        Dim objs = ed.SelectImplied
        Dim sets As New List(Of ObjectId)
        Dim entIds1 As New List(Of ObjectId)
        If objs.Status = PromptStatus.OK Then
            sets = objs.Value.GetObjectIds.ToList
        Else
            entIds1 = EDs.SelectAll(ed, 0, "3DSOLID,*LINE", -3, 1001, "MIVELIA.PRC.3DSOLID,MIVELIA.PRC.3DLINE")
            If entIds1.Any Then entIds1.SetImpiled()
        End If
        EDs.RunCmdAsync(Me, "_-view _SWiso _vscurrent _e _Zoom _o _p  ")

        ' Resets the shared counter so that the next ISOVIEWChange click starts at _SEiso.
        i = 0
    End Sub
    Private Shared i As Integer = 0
    Private Shared viewIsos As New List(Of String) From {"_-view _SEiso ", "_-view _SWiso ", "_-view _NEiso ", "_-view _NWiso "}
    Private Sub ISOVIEWChange_Click(sender As Object, e As RoutedEventArgs)
        If i > 3 Then i = 0
        ' Interlocked.Increment returns the new value, and Min(new, new - 1) is the old value. The
        ' old value is used as the index while i advances, so the clicks cycle through indexes 0
        ' to 3, and the reset starts over after 3.
        EDs.RunCmdAsync(Me, viewIsos(Math.Min(System.Threading.Interlocked.Increment(i), i - 1)))
    End Sub

    Private Sub TOPVIEW_Click(sender As Object, e As RoutedEventArgs)
        EDs.RunCmdAsync(Me, "_-view _TOP _vscurrent _2d ")
    End Sub

    Private Sub bMake3d_Click(sender As Object, e As RoutedEventArgs)
        MyCommands.PRCMake3d()
    End Sub

    Private Sub cb_PRCDel3dcmd_Click(sender As Object, e As RoutedEventArgs)
        MyCommands.Del3d_MBMB_Solid()
    End Sub

    Private Sub bXuatChiTietMB_Click(sender As Object, e As RoutedEventArgs)
        Dim doc = EDs.DOC
        ' The active document stays locked for as long as the modal dialog is open.
        Using l = doc.LockDocument
            Dim Dlg As Mong_bang_new = New Mong_bang_new
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(Dlg)
        End Using
    End Sub
End Class
End Namespace

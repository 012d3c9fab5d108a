' Registers the plugin's commands and holds the palettes and WPF forms they share. The forms are
' created with the class and kept in shared fields, so other modules read values from them, such
' as the tbChieuCao heights in taodamwpf and thepmien. The palettes are created by the first
' command that needs them and are only shown again afterwards.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports vallavan.vallavan.User_Licence

Namespace Mat_bang_dam
Public Class MyCommands
    Public Shared t1palette As BKMPalette
    Public Shared thcds1palette As THKLCDSPalette
    Public Shared readEtabwpf As New THKLSanEtabsWPF

    Public Shared thdampalette As THKLDAMPalette
    Public Shared taodamwpf As New TaoDamWPF
    Public Shared taocotwpf As New TaoCotWPF
    Public Shared theplop As New ThepLop
    Public Shared thepmien As New ThepMien
    Public Shared thklcdswpf As New THKLCDSWPF
    Public Shared thkltuong As New THKLTuong2WPF
    Public Shared thkldamwpf As New THKLDamWPF

    Public Shared Sub CheckIntersects()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database
        Dim ids = EDs.Select(ed, {0, "*LINE"})
        ' Needs at least two selected curves and prints the Curves.IntersectP result for the first
        ' two ids only.
        If ids.Count > 1 Then
            Using tr = db.TransactionManager.StartTransaction
                Dim cv1 = TryCast(tr.GetObject(ids(0), OpenMode.ForRead), Curve)
                Dim cv2 = TryCast(tr.GetObject(ids(1), OpenMode.ForRead), Curve)
                EDs.Princ("c1xc2=" & Curves.IntersectP(cv1, cv2, Intersect.OnBothOperands), "")
                tr.Commit()
            End Using
        End If
    End Sub
    Public Shared Sub MDA_Apply()
        Dim doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim ed = doc.Editor
        Dim db = doc.Database
        ' Every selected dimension goes through MCRApply.MCR_apply with the flag True.
        Dim ids = EDs.Select(ed, {0, "*DIMENSION"})
        If ids.Count > 0 Then
            MCRApply.MCR_apply(ids.ToCollection, True)
        End If
    End Sub
    <CommandMethod("MBD_SXCAD")> _
    Public Shared Sub MBD_SXCAD()
        ' Created on first call and then reused, so later calls show the same palette instance.
        If t1palette Is Nothing Then
            t1palette = New BKMPalette
        End If
        t1palette.Visible = True
    End Sub
    <CommandMethod("TKD_SXCAD")> _
    Public Shared Sub TKD_SXCAD()
        TongHopDams.TongHopDam()
    End Sub
    <CommandMethod("TKS_SXCAD")> _
    Public Shared Sub TKTS_SXCAD()
        Dim eb As New Active_main
        ' Bar totals and the table are produced only when Kiem_Tra_Ban_Quyen99 returns true;
        ' otherwise a new Active_main opens as a modal dialog. TenCK and SoluongCK are passed as
        ' raw text from the TaoDamWPF form.
        Dim kq = eb.Kiem_Tra_Ban_Quyen99()
        If kq Then
            Dim tks = TongHopBlockSteels.TongHopThanhThep(taodamwpf.TenCK.Text, taodamwpf.SoluongCK.Text)
            ' No table is drawn when the totals are empty.
            If tks.Any Then
                TongHopBlockSteels.DrawTable(tks)
            End If
        Else
            Dim eb1 As New Active_main
            Autodesk.AutoCAD.ApplicationServices.Application.ShowModalDialog(eb1)
        End If


    End Sub
    <CommandMethod("XTL_SXCAD")> _
    Public Shared Sub Tong_Hop_Khoi_luong_cotdamsan()
        ' Same create-once pattern as MBD_SXCAD, used for both volume palettes.
        If thcds1palette Is Nothing Then
            thcds1palette = New THKLCDSPalette
        End If
        thcds1palette.Visible = True
    End Sub
    <CommandMethod("LKD_SXCAD")> _
    Public Shared Sub Tong_Hop_Khoi_luong_dam()
        If thdampalette Is Nothing Then
            thdampalette = New THKLDAMPalette
        End If
        thdampalette.Visible = True
    End Sub
End Class
End Namespace

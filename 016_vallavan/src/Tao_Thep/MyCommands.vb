' Registers AutoCAD commands that open a shared palette, show or export steel statistics, and copy
' steel data from one drawing object to others. The three palette commands fill static fields only
' when they are Nothing, so each page and the palette are built once and reused by later commands.
' The instance commands share the tkthepform field, which AutoCAD keeps on the command class
' instance it creates for each document.
Imports Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application
Imports AcadDoc = Autodesk.AutoCAD.ApplicationServices.Document
Imports AcadDb = Autodesk.AutoCAD.DatabaseServices
Imports AcadGeo = Autodesk.AutoCAD.Geometry
Imports AcadGi = Autodesk.AutoCAD.GraphicsInterface
Imports AcadUtils = Autodesk.AutoCAD.Internal.Utils

Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports vallavan.Mat_Bang_Dam

Namespace Tao_Thep
Partial Public Class MyCommands
    Public Shared t1palette As BKMPalette
    Public Shared _TaoThepWPF As TaoThepWPF
    Public Shared _TaoKhoiWPF As TaoKhoiWPF
    Public Shared _ChenThepWPF As ChenThepWPF
    Public Shared _EditThepBlockWPF As EditThepBlockWPF
    Public Shared _GarnovoSxcadWPF As GarnovoSxcadPaletteWPF

    ''' <summary>
    ''' Builds any missing page and the palette, then shows the palette without calling Activate.
    ''' </summary>
    <CommandMethod("TAOTHEP_SXCAD")>
    Public Shared Sub ShowFGCPaletteSet()
        If _TaoThepWPF Is Nothing Then
            _TaoThepWPF = New TaoThepWPF()
        End If

        If _TaoKhoiWPF Is Nothing Then
            _TaoKhoiWPF = New TaoKhoiWPF()
        End If

        If _ChenThepWPF Is Nothing Then
            _ChenThepWPF = New ChenThepWPF()
        End If
        If _EditThepBlockWPF Is Nothing Then
            _EditThepBlockWPF = New EditThepBlockWPF()
        End If
        If _GarnovoSxcadWPF Is Nothing Then
            _GarnovoSxcadWPF = New GarnovoSxcadPaletteWPF()
        End If
        If t1palette Is Nothing Then
            t1palette = New BKMPalette()
        End If
        t1palette.Visible = True
    End Sub

    <CommandMethod("EDT_SXCAD")>
    Public Shared Sub EDT_SXCAD_cmd()
        ' This command does not create _GarnovoSxcadWPF.
        If t1palette Is Nothing Then
            t1palette = New BKMPalette()
        End If
        If _TaoThepWPF Is Nothing Then
            _TaoThepWPF = New TaoThepWPF()
        End If
        If _TaoKhoiWPF Is Nothing Then
            _TaoKhoiWPF = New TaoKhoiWPF()
        End If
        If _ChenThepWPF Is Nothing Then
            _ChenThepWPF = New ChenThepWPF()
        End If
        If _EditThepBlockWPF Is Nothing Then
            _EditThepBlockWPF = New EditThepBlockWPF()
        End If
        t1palette.Visible = True
        ' Passes index 3 to Activate so the palette opens on that page; GARNOVO_SXCAD passes 4
        ' instead.
        t1palette.Activate(3)
    End Sub

    <CommandMethod("GARNOVO_SXCAD")>
    Public Shared Sub GARNOVO_SXCAD_cmd()
        If _GarnovoSxcadWPF Is Nothing Then
            _GarnovoSxcadWPF = New GarnovoSxcadPaletteWPF()
        End If
        If _TaoThepWPF Is Nothing Then
            _TaoThepWPF = New TaoThepWPF()
        End If
        If _TaoKhoiWPF Is Nothing Then
            _TaoKhoiWPF = New TaoKhoiWPF()
        End If
        If _ChenThepWPF Is Nothing Then
            _ChenThepWPF = New ChenThepWPF()
        End If
        If _EditThepBlockWPF Is Nothing Then
            _EditThepBlockWPF = New EditThepBlockWPF()
        End If
        If t1palette Is Nothing Then
            t1palette = New BKMPalette()
        End If
        t1palette.Visible = True
        t1palette.Activate(4)
    End Sub

    ''' <summary>
    ''' Created with the command class instance and reused on every run, so the form keeps its state
    ''' between calls in the same document.
    ''' </summary>
    Dim tkthepform As New TaoThepFrm
    <CommandMethod("TKTHEP_SXCAD")>
    Public Sub Thongke_Thep()
        Khoi_Tao_sxcad()
        WriteLine("sxCAD | Thống kê thép", "")
        Try
            ' If the modal show throws an AutoCAD runtime exception, the form is opened modeless
            ' instead; other exception types still propagate.
            tkthepform.ShowDialog()
        Catch ex As Autodesk.AutoCAD.Runtime.Exception
            tkthepform.Show()
        End Try
    End Sub

    <CommandMethod("XTK_SXCAD")>
    Public Sub Xuat_Thong_ke_thep_da_gan()
        Khoi_Tao_sxcad()
        WriteLine("sxCAD | Thống kê thép", "")
        A1B2C3()
        ' A separate form instance from tkthepform, used only to build the list that DrawTable
        ' then draws.
        Dim _tkform As New TaoThepFrm
        Dim tkthep As List(Of CauKienInfor) = _tkform.Xuat_Thong_ke_thep_da_gan()
        tkthep.DrawTable()
    End Sub

    <CommandMethod("MPS_SXCAD")>
    Public Sub Copy_Xdata_thep_da_gan()
        WriteLine("sxCAD | Copy dữ liệu thép đã gán", "")
        A1B2C3()

        Dim ed As Editor = DOC.Editor
        WriteLine("Chọn đối tượng gốc để Sao chép: ", "")
        ' The values -3 and 1001 are the DXF group codes for extended data and its registered
        ' application name, passed here alongside that application name.
        Dim obj_goc = cmdReadSTables.SelectSingle(ed, 0, "*LINE,CIRCLE,INSERT,SPLINE,ARC", -3, 1001, "MIVELIA.VHH.TTH")
        ' A null id means no source object was picked, so nothing is copied.
        If obj_goc.IsNull Then
            WriteLine("sxCAD | Không tìm thấy đối tượng để Sao chép dữ liệu thép", "")
            Exit Sub
        End If
        WriteLine("Chọn đối tượng đích: ", "")
        Dim ids = EDs.Select(ed, 0, "*LINE,CIRCLE,INSERT,SPLINE,ARC")
        If ids.Count = 0 Then
            WriteLine("sxCAD | Không tìm thấy đối tượng để Gán dữ liệu thép", "")
            Exit Sub
        End If
        Using tr As Transaction = DOC.TransactionManager.StartTransaction
            ' The last argument opens objects even on locked layers; erased objects are not
            ' opened.
            Dim ent_goc = CType(tr.GetObject(obj_goc, OpenMode.ForWrite, False, True), Entity)
            ' The steel data is read once and the same object is saved to every target.
            Dim SPitem As SteelInfor = SteelInfor.ReadFrom(ent_goc)
            For Each objId In ids
                Dim ent = CType(tr.GetObject(objId, OpenMode.ForWrite, False, True), Entity)
                SPitem.SaveTo(ent)
                ent.SetLayer(LA_TC())
                ' Color index 256 is ByLayer, so targets take the color of the layer set just
                ' above.
                ent.ColorIndex = 256
            Next
            ' Without this commit, disposing the transaction would discard every change.
            tr.Commit()
        End Using
    End Sub

End Class
End Namespace

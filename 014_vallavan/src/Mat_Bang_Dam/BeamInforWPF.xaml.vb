' A WPF panel for one beam: it shows the beam's index and one BeamSegmentWPF row for each entry in
' Beam.Items. Clicking the redo button lets the user pick beam dimensions, and support lines when
' needed, in the active drawing. TinhGoiDam then recomputes Beam.Items from them and the rows are
' rebuilt. FLS must be assigned before that click, because its Boundaries list is read and grows
' with the picked lines.
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports vallavan.Mat_Bang_Dam
Imports System.Windows

Namespace Mat_Bang_Dam
Public Class BeamInforWPF
    Property Beam As BeamInfor
    Friend Property FLS As FloorSumary
    Public Sub New(ByVal b As BeamInfor,
                   ByVal ind As Integer)

        ' Hàm này được gọi bởi Designer.
        InitializeComponent()


        Beam = b

        ' The label shows the position passed in, so ind 3 displays as "3.".
        STT.Content = ind & "."

        For Each h In Beam.Items
            ' Row numbers are 1-based positions taken from IndexOf within Beam.Items.
            Dim c = New BeamSegmentWPF(h, Beam.Items.IndexOf(h) + 1)
            Goals.Children.Add(c)
        Next

        ' Binding the control to itself lets the XAML bindings resolve against Beam and FLS.
        Me.DataContext = Me

    End Sub

    Private Sub lbDoLai_Click(sender As Object, e As RoutedEventArgs)
        ' Lấy tài liệu hiện tại và cơ sở dữ liệu
        Dim oDoc As Document = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument
        Dim oEditor As Editor = oDoc.Editor

        EDs.WriteLine("Chọn tim dầm: ...", "")
        ' Only dimension entities carrying extended data registered under "MIVELIA.MBD.BEA" are
        ' offered, using DXF codes -3 and 1001.
        Dim beams = EDs.Select(oEditor, 0, "*DIMENSION", -3, 1001, "MIVELIA.MBD.BEA")

        ' With nothing picked, the existing segments are left unchanged.
        If beams.Count = 0 Then
            Exit Sub
        End If

        EDs.WriteLine("Chọn nét gối dầm: ...", "")

        Dim boundaries = Me.FLS.Boundaries

        ' Support lines on layer "LA.BT" are asked for only when the floor summary has no
        ' boundaries yet; otherwise the existing boundaries are reused and nothing more is added.
        Dim beambounds = If(boundaries.Count = 0, EDs.Select(oEditor, 0, "*LINE", 8, "LA.BT"), New List(Of ObjectId)())


        Dim db = oDoc.Database
        ' Bắt đầu giao dịch
        Using prTrans As Transaction = db.TransactionManager.StartTransaction

            Dim ObjList = New List(Of RotatedDimension)
            Dim ObjData = New List(Of BeamInfor)
            For Each blkId In beams
                ' Mở đối tượng của chiều xoay
                Dim Dim1 As RotatedDimension = TryCast(prTrans.GetObject(blkId, OpenMode.ForRead), RotatedDimension)
                ' Only rotated dimensions with computable bounds can be read as beams.
                If Dim1 Is Nothing OrElse Not Dim1.Bounds.HasValue Then
                    Continue For
                End If
                Dim bea = BeamInfor.ReadFrom(Dim1)
                ' A beam is kept only with positive width and height and an axis longer than 10
                ' drawing units.
                If bea.B > 0.0 AndAlso bea.H > 0.0 AndAlso Curves.Length(bea.Curve) > 10 Then
                    ObjData.Add(bea)
                    ObjList.Add(Dim1)
                End If
            Next

            For Each blkId In beambounds
                Dim Dim1 As Curve = TryCast(prTrans.GetObject(blkId, OpenMode.ForRead), Curve)
                If Dim1 Is Nothing OrElse Not Dim1.Bounds.HasValue OrElse Curves.Length(Dim1) < 10 Then
                    Continue For
                End If
                ' Clones are stored so the curves stay usable after the transaction is disposed
                ' without a commit.
                boundaries.Add(DirectCast(Dim1.Clone(), Curve))
            Next

            Beam.Items = TinhGoiDam(ObjData, Beam, boundaries)

            ' All rows are recreated, so their numbering follows the new Items order.
            Goals.Children.Clear()

            For Each h As BeamInfor In Beam.Items
                Dim c = New BeamSegmentWPF(h, Beam.Items.IndexOf(h) + 1)
                Goals.Children.Add(c)
            Next

        End Using
    End Sub
End Class
End Namespace

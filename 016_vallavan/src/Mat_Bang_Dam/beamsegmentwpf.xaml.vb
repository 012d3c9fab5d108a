Imports System.Windows
Imports System.Windows.Controls
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Mat_Bang_Dam
''' <summary>
''' One row per beam segment. The length label binds to Beam.Length through DataContext = Me.
''' </summary>
Public Class BeamSegmentWPF
    Public Property Beam As BeamInfor
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Sub New(b As BeamInfor, ind As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Beam = b
        STT.Content = CStr(ind) & "."
        Me.DataContext = Me
    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs)

    End Sub

    Private Sub bGetLength_Click(sender As Object, e As RoutedEventArgs)
        Dim p1Opt As New PromptPointOptions(vbLf & "Specify first point: ")
        Dim ed = Curs.Editor
        Dim pr = ed.GetPoint(p1Opt)
        If pr.Status <> PromptStatus.OK Then Exit Sub
        Dim ps = pr.Value.ToWCS
        Dim p1Opt2 As New PromptPointOptions(vbLf & "Specify second point: ")

        ' The first picked point is the base, so the cursor drags a rubber band from it to the
        ' second point.
        p1Opt2.BasePoint = pr.Value
        p1Opt2.UseBasePoint = True
        Dim pr2 = ed.GetPoint(p1Opt2)
        If pr2.Status <> PromptStatus.OK Then Exit Sub
        Dim pe = pr2.Value.ToWCS
        ' The text is rounded to 1 decimal for comparison with the label, e.g. 2500.004 gives
        ' "2500".
        Dim newL = Math.Round(ps.Dist2d(pe), 1).ToString
        ' Picks of 1 unit or less, or an unchanged rounded length, ask nothing.
        If ps.Dist2d(pe) > 1 AndAlso newL <> lbLength.Content.ToString Then
            Dim mbx = MessageBox.Show("Bạn có muốn cập nhật chiều dài đoạn: L." & STT.Content & " " & lbLength.Content & " -> " & newL, "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel)
            ' Only Yes changes the segment. No and Cancel keep it as it was.
            If mbx = MessageBoxResult.Yes Then
                Beam.P01 = ps
                Beam.P02 = pe
                Beam.Curve = New Line(ps, pe)
                ' The label is set here, rounded to 1 decimal.
                lbLength.Content = Math.Round(Curves.Length(Beam.Curve), 1).ToString
            End If
        End If
    End Sub

End Class
End Namespace

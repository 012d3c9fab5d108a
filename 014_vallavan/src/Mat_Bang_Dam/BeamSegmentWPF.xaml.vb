' A WPF row that shows one beam segment with its 1-based index and lets the user re-measure it by
' picking two points in the AutoCAD editor. The segment's length is updated only after a Yes
' answer, and then the bound BeamInfor gets new endpoints and a new Line curve.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports vallavan.Mat_bang_dam

Namespace Mat_Bang_Dam
    Partial Public Class BeamSegmentWPF
        Inherits UserControl

        Public Property Beam As BeamInfor
        Public Sub New()

            ' This call is required by the designer.
            InitializeComponent()
        End Sub
        ''' <summary>
        ''' Define a BeamSegment
        ''' </summary>
        Public Sub New(b As BeamInfor, ind As Integer)
            InitializeComponent()
            Beam = b
            ' The index is shown with a trailing period, so an index of 3 displays as "3.".
            Me.STT.Content = ind & "."
            ' The control is its own DataContext, so XAML bindings resolve against the Beam
            ' property.
            Me.DataContext = Me
        End Sub
        Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs)

        End Sub
        Private Sub bGetLength_Click(sender As Object, e As System.Windows.RoutedEventArgs)
            Dim cpo As New Autodesk.AutoCAD.EditorInput.PromptPointOptions("" & vbLf & "Specify first point: ")
            Dim ed As Autodesk.AutoCAD.EditorInput.Editor = Mat_bang_dam.Curs.Editor
            Dim cpr As Autodesk.AutoCAD.EditorInput.PromptPointResult
            cpr = ed.GetPoint(cpo)
            If cpr.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Return
            ' Picks are converted to WCS, so the stored endpoints do not depend on the UCS that is
            ' active when the user picks.
            Dim p01 As Point3d = cpr.Value.ToWCS
            cpo = New Autodesk.AutoCAD.EditorInput.PromptPointOptions("" & vbLf & "Specify second point: ")
            ' Using the first pick as the base point draws a rubber-band line while the second
            ' point is chosen.
            cpo.BasePoint = cpr.Value
            cpo.UseBasePoint = True
            cpr = ed.GetPoint(cpo)
            If cpr.Status <> Autodesk.AutoCAD.EditorInput.PromptStatus.OK Then Return
            Dim p02 As Point3d = cpr.Value.ToWCS
            Dim s As String = Math.Round(p01.Dist2d(p02), 2).ToString
            ' Picks less than 1 drawing unit apart are ignored, as is a pick whose two-decimal
            ' length text matches the label; No or Cancel leaves the beam unchanged.
            If p01.Dist2d(p02) > 1 AndAlso s <> Me.lbLength.Content.ToString Then
                If MessageBox.Show("Bạn có muốn cập nhật chiều dài đoạn: " _
                    & "L." & STT.Content & " " & Me.lbLength.Content & " -> " & s,
                                   "Chương trình Mặt bằng dầm", MessageBoxButton.YesNoCancel) = MessageBoxResult.Yes Then

                    Beam.P01 = p01
                    Beam.P02 = p02
                    ' The new Line is only kept on the beam in memory; it is not added to any
                    ' drawing database here.
                    Beam.Curve = New Autodesk.AutoCAD.DatabaseServices.Line(p01, p02)
                    lbLength.Content = Math.Round(Curves.Length(Beam.Curve), 1).ToString
                End If
            End If
        End Sub
    End Class
End Namespace

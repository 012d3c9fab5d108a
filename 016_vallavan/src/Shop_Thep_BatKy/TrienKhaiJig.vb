' Drags copies of a set of curves with the cursor so the user can choose where to place them, then
' exposes the chosen point. Sampler stores each newly picked point. WorldDraw then redraws every
' preview curve, moved by the vector from the given centroid to that point. The caller's curves
' are only read, and each frame draws throwaway clones.
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface

Namespace Shop_Thep_BatKy
''' <summary>
''' DrawJig dùng để hiển thị bản xem trước của các đối tượng theo vị trí chuột.
''' Giá trị chọn cuối cùng (điểm chèn) được truy xuất qua thuộc tính ResultPoint.
''' </summary>
Friend Class TrienKhaiJig
    Inherits DrawJig

    Private ReadOnly _previews As List(Of Curve)
    Private ReadOnly _centroid As Point3d
    Private ReadOnly _ucs As Matrix3d
    Private _wcsPoint As Point3d

    ''' <summary>Điểm chèn được chọn trong WCS.</summary>
    Public ReadOnly Property ResultPoint As Point3d
        Get
            Return _wcsPoint
        End Get
    End Property

    Public Sub New(previews As List(Of Curve), centroid As Point3d, ucs As Matrix3d)
        _previews = previews
        _centroid = centroid
        _ucs = ucs
        ' Starting at the centroid gives a zero displacement, so before the first sample the
        ' previews sit exactly over the originals.
        _wcsPoint = centroid
    End Sub

    Protected Overrides Function Sampler(prompts As JigPrompts) As SamplerStatus
        Dim opts As New JigPromptPointOptions(vbCrLf & "Chọn điểm đặt triển khai thép: ")
        opts.UserInputControls = UserInputControls.Accept3dCoordinates

        Dim res As PromptPointResult = prompts.AcquirePoint(opts)
        If res.Status <> PromptStatus.OK Then Return SamplerStatus.Cancel

        Dim newPt As Point3d = res.Value
        ' Movements under a millionth of a unit return NoChange, so AutoCAD does not redraw for
        ' cursor jitter.
        If newPt.DistanceTo(_wcsPoint) < 0.000001 Then Return SamplerStatus.NoChange

        _wcsPoint = newPt
        Return SamplerStatus.OK
    End Function

    Protected Overrides Function WorldDraw(draw As WorldDraw) As Boolean
        ' Example: a centroid of (10,0,0) and a cursor at (15,5,0) give a displacement of (5,5,0),
        ' and every clone is shifted by that amount.
        Dim displacement As Matrix3d = Matrix3d.Displacement(_wcsPoint - _centroid)
        For Each cv In _previews
            If cv Is Nothing Then Continue For
            ' Each clone is transformed, drawn and then disposed in Finally. The stored curves
            ' therefore never move, and a clone is still released if drawing throws.
            Dim preview As Curve = TryCast(cv.Clone(), Curve)
            If preview Is Nothing Then Continue For
            Try
                preview.TransformBy(displacement)
                draw.Geometry.Draw(preview)
            Finally
                preview.Dispose()
            End Try
        Next
        Return True
    End Function

End Class

End Namespace

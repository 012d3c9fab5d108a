' Builds temporary highlight graphics over AutoCAD entities or points and removes them when a
' command starts. A constructor fills the marker list with coloured outline rectangles, coloured
' clones of the entities, or circles sized from the current view size. Draw subscribes to the
' active document's CommandWillStart and adds each non-null marker to the TransientManager.
' Depending on ClearWhenMode, the handler calls Clear, which erases and disposes the markers and
' unsubscribes. The shared Color and ColorCC fields are read during construction, so callers set
' them first.
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface

Namespace Mat_Bang_Dam
Public Class MarkupOverrides
    Public Enum ClearWhen As Integer
        AnyCommand = 0
        Regen = 1
        Specify = 2
    End Enum

    Public Enum MarkupHow As Integer
        Rectangle
        Cloud
        RoundRectangle
        Highlight
        Offset
    End Enum

    ''' <summary>
    ''' Shared colour for rectangles and clones; ColorCC is used for the point circles.
    ''' </summary>
    Public Shared Color As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
    Public Shared ColorCC As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
    Public ReadOnly Property HasEntity As Boolean
        Get
            Return m_mrkers.Any OrElse m_Circles.Any
        End Get
    End Property

    Public ClearCommands As New List(Of String)
    Public ClearWhenMode As ClearWhen = ClearWhen.AnyCommand
    Public MarkupHowMode As MarkupHow = MarkupHow.Highlight
    Public ViewScale As Double = 0.01
    Public MaxScale As Double = -1.0F
    Public MinScale As Double = -1.0F
    Public TransientDrawingMode As TransientDrawingMode = TransientDrawingMode.DirectTopmost
    Private m_mrkers As New List(Of DatabaseServices.Entity)
    Private m_Circles As New List(Of DatabaseServices.Circle)
    Private intColl As New Geometry.IntegerCollection

    Public Sub New()

    End Sub
    Public Sub New(ents As List(Of DatabaseServices.Entity), mkh As MarkupHow)
        Select Case mkh
            Case MarkupHow.Cloud
            Case MarkupHow.RoundRectangle
            Case MarkupHow.Rectangle
                For Each ent In ents
                    If ent.Bounds Is Nothing Then Continue For
                    Dim exts = ent.Bounds.Value
                    ' Here ViewScale, MinScale and MaxScale still hold their defaults, so the
                    ' scale is VIEWSIZE × 0.01 with no clamping. With VIEWSIZE 200 the offset is
                    ' min(4, 0.125 × (w + h)), which is 2 for a 10 by 6 box.
                    exts = exts.GetOffset(Math.Min(GetScale(ViewScale) * 2, 0.125 * (exts.Width + exts.Height)))
                    Dim pline = exts.ToPolyline()
                    pline.Color = Color
                    m_mrkers.Add(pline)
                Next
            Case MarkupHow.Offset
            Case MarkupHow.Highlight
                For Each ent In ents
                    ' Cloning leaves the caller's entities unchanged; only the copies are
                    ' recoloured, drawn and later disposed.
                    Dim clo = TryCast(ent.Clone, DatabaseServices.Entity)
                    clo.Color = Color
                    m_mrkers.Add(clo)
                Next
            Case Else
                m_mrkers = ents.Clone()
        End Select
        MarkupHowMode = mkh
    End Sub

    Public Sub New(Coordinates As List(Of Geometry.Point3d), Optional vscale As Double = 0.01, Optional min As Double = -1, Optional max As Double = -1)
        ' The clamps are stored before GetScale runs, so they apply to the circle radius.
        ViewScale = vscale
        MaxScale = max
        MinScale = min
        Dim s = GetScale(vscale)
        For Each cen In Coordinates
            Dim circ As New DatabaseServices.Circle(cen, Geometry.Vector3d.ZAxis, s)
            circ.Color = ColorCC
            m_mrkers.Add(circ)
        Next
    End Sub

    Private Function GetScale(vsscale As Double) As Double
        ' The scale follows the current view height, so markers keep a steady size on screen:
        ' VIEWSIZE 500 × 0.01 gives 5, and with MinScale 8 it becomes 8. A bound at or below
        ' 0.00001, including the -1 default, disables that clamp.
        Dim res = Sysvar.VIEWSIZE * vsscale
        If MinScale > 0.00001 AndAlso res < MinScale Then res = MinScale
        If MaxScale > 0.00001 AndAlso res > MaxScale Then res = MaxScale
        Return res
    End Function

    Public Sub Draw()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        ' Each instance subscribes on its own, so each markup clears itself independently when a
        ' command starts.
        AddHandler doc.CommandWillStart, AddressOf doc_CommandWillStart

        For Each ent In m_mrkers
            If ent IsNot Nothing Then TransientManager.CurrentTransientManager.AddTransient(ent, TransientDrawingMode, 128, intColl)
        Next
    End Sub

    Private Sub Doc_ViewChanged(sender As Object, e As EventArgs)
    End Sub
    Private Sub doc_CommandWillStart(sender As Object, e As CommandEventArgs)
        ' The case-insensitive match applies only in Specify mode; AnyCommand clears on the first
        ' command of any kind.
        If (ClearWhenMode = ClearWhen.Specify AndAlso ClearCommands.Any(Function(x) x.ToUpper = e.GlobalCommandName.ToUpper)) OrElse
            (ClearWhenMode = ClearWhen.Regen AndAlso e.GlobalCommandName.Any("REGEN")) OrElse
            ClearWhenMode = ClearWhen.AnyCommand Then Clear()
    End Sub


    Public Sub Clear()
        ClearMarkers()
    End Sub

    Private Sub ClearMarkers()
        For Each ent In m_mrkers
            TransientManager.CurrentTransientManager.EraseTransient(ent, intColl)
            ent.Dispose()
        Next

        For Each ent In m_Circles
            TransientManager.CurrentTransientManager.EraseTransient(ent, intColl)
            ent.Dispose()
        Next
        ' Detaching runs inside Try, so a failure to reach the active document does not stop the
        ' lists from being emptied.
        Try
            Dim doc = Core.Application.DocumentManager.MdiActiveDocument
            RemoveHandler doc.CommandWillStart, AddressOf doc_CommandWillStart
        Catch ex As Exception

        End Try
        ' Emptying both lists makes HasEntity false.
        m_Circles.Clear()
        m_mrkers.Clear()
    End Sub

End Class
End Namespace

' Builds transient markers and shows them over the drawing through the AutoCAD TransientManager.
' The markers can be outline rectangles, the entities themselves, stacked text lines, scaled
' entities or small circles. A constructor fills the private marker list; Draw then subscribes to
' the active document's CommandWillStart and ViewChanged events and adds each non-null marker as a
' transient. When a starting command matches ClearWhenMode, the handler calls Clear, which erases
' and disposes the markers and unsubscribes. The colour comes from the shared Color field, which
' is read at construction time.
Imports System.Threading
Imports Autodesk.AutoCAD
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.GraphicsInterface

Namespace Mat_Bang_Dam
Public Class MarkupItem

    ''' <summary>
    ''' Shared list walked by ClearMarkup; each entry is cleared and then the list is replaced.
    ''' </summary>
    Public Shared Markups As New List(Of MarkupItem)

    ''' <summary>
    ''' Shared by all instances and read inside the constructors, so it must be set before
    ''' constructing.
    ''' </summary>
    Public Shared Color As Color = Color.FromColorIndex(ColorMethod.ByAci, 1)
    Public ClearCommands As New List(Of String)
    Public ClearWhenMode As ClearWhen = ClearWhen.AnyCommand
    Public MarkupHowMode As MarkupHow = MarkupHow.Highlight
    Public TransientDrawingMode As GraphicsInterface.TransientDrawingMode = GraphicsInterface.TransientDrawingMode.DirectTopmost
    Public ViewScale As Double = 0.01
    Public MaxScale As Double = -1.0F
    Public MinScale As Double = -1.0F


    Private m_mrkers As New List(Of DatabaseServices.Entity)
    ''' <summary>
    ''' Empty collection passed both to AddTransient and to EraseTransient, so the erase call uses
    ''' the same collection as the add.
    ''' </summary>
    Private intColl As New Geometry.IntegerCollection

    Public Sub New()

    End Sub
    Public Sub New(ents As List(Of DatabaseServices.Entity), Optional mkh As MarkupHow = MarkupHow.Highlight, Optional transientMode As GraphicsInterface.TransientDrawingMode = GraphicsInterface.TransientDrawingMode.Highlight)
        Select Case mkh
            Case MarkupHow.Cloud
            Case MarkupHow.RoundRectangle
            Case MarkupHow.Rectangle
                For Each ent In ents
                    If ent.Bounds Is Nothing Then Continue For
                    Dim exts = ent.Bounds.Value
                    ' The offset is the smaller of twice the scale and an eighth of width plus
                    ' height. GetScale returns ViewScale unchanged here, so with the default 0.01
                    ' the offset is 0.02 unless the box is small; for example, a 0.05 by 0.03 box
                    ' gives 0.01.
                    exts = exts.GetOffset(Math.Min(GetScale(ViewScale) * 2, 0.125 * (exts.Width + exts.Height)))
                    Dim pline = exts.ToPolyline()
                    pline.Color = Color
                    m_mrkers.Add(pline)
                Next
            Case MarkupHow.Offset
            Case MarkupHow.Highlight
                For Each ent In ents
                    ' The caller's entities are stored directly, not copied, so Clear later
                    ' disposes them. Only this branch applies the transientMode argument; the
                    ' other branches keep DirectTopmost.
                    m_mrkers.Add(ent)
                    TransientDrawingMode = transientMode
                Next
            Case MarkupHow.Leader

            Case Else
                m_mrkers = ents.Clone()
        End Select
        MarkupHowMode = mkh
    End Sub


    Public Sub New(pos As Geometry.Point3d, strs As String, Optional vscale As Double = 0.01, Optional sts As String = "", Optional min As Double = -1, Optional max As Double = -1)
        ViewScale = vscale
        MaxScale = max
        MinScale = min
        Dim s = GetScale(vscale)
        Dim ents As New List(Of DatabaseServices.Entity)
        Dim ii = 0
        ' Each non-blank line of the LF-separated text becomes its own DBText; blank lines are
        ' skipped and do not advance the line counter.
        For Each str As String In strs.Split(vbLf)
            If str.Trim = "" Then Continue For
            Dim txt As New DatabaseServices.DBText
            txt.TextString = str.Trim
            ' The height never drops below 0.001, even when vscale is zero or negative.
            txt.Height = Math.Max(0.001, s)
            ' Increment returns the new count, and ii - 1 is read after it, so Min yields the
            ' zero-based line index. The first line sits at y 0, the second at -1.2 s and the
            ' third at -2.4 s; with s = 0.01 that is 0, -0.012 and -0.024.
            txt.Position = Geometry.Point3d.Origin.Move(0,
                -Math.Min(Threading.Interlocked.Increment(ii), ii - 1) * 1.2 * s, 0)
            If sts <> "" Then txt.SetTextStyle(sts)
            ents.Add(txt)
        Next
        Dim extx = Tao_Thep.DBObjectCollectionExtensions.GetExtents(ents)
        For Each ent In ents
            ' Text is laid out around the origin first, and then each line is moved by the same
            ' displacement so that the first line lands on pos.
            ent.TransformBy(Geometry.Matrix3d.Displacement(pos - Geometry.Point3d.Origin))
        Next
        m_mrkers.AddRange(ents)
        Return
    End Sub
    Public Sub New(ents As List(Of DatabaseServices.Entity), pos As Geometry.Point3d, Optional vscale As Double = 0.01, Optional min As Double = -1, Optional max As Double = -1)
        ViewScale = vscale
        MaxScale = max
        MinScale = min
        Dim s = GetScale(vscale)
        For Each ent In ents
            ' Each entity is scaled about pos and drawn as is, so the caller's objects are changed
            ' in place and are later disposed by Clear.
            ent.TransformBy(Geometry.Matrix3d.Scaling(s, pos))
            m_mrkers.Add(ent)
        Next
    End Sub
    Public Sub New(Coordinates As List(Of Geometry.Point3d), Optional vscale As Double = 0.01, Optional min As Double = -1, Optional max As Double = -1)
        ViewScale = vscale
        MaxScale = max
        MinScale = min
        Dim s = GetScale(vscale)
        For Each cen In Coordinates
            ' The radius equals the scale, which here is vscale itself, so the default gives
            ' circles of radius 0.01 in the XY plane.
            Dim circ As New DatabaseServices.Circle(cen, Geometry.Vector3d.ZAxis, s)
            circ.Color = Color
            m_mrkers.Add(circ)
        Next
    End Sub
    Public ReadOnly Property HasEntity As Boolean
        Get
            Return m_mrkers.Any()
        End Get
    End Property
    Private Function GetScale(vsscale As Double) As Double
        Return vsscale
    End Function
    Public Sub Draw()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        Dim db = doc.Database
        ' Handlers attach to whichever document is active now, while Clear detaches from the
        ' document active at that later moment, so both moments need the same document.
        AddHandler doc.CommandWillStart, AddressOf doc_CommandWillStart
        AddHandler doc.ViewChanged, AddressOf Doc_ViewChanged

        For Each ent In m_mrkers
            If ent IsNot Nothing Then GraphicsInterface.TransientManager.CurrentTransientManager.AddTransient(ent, TransientDrawingMode, 128, intColl)
        Next
    End Sub

    Private Sub Doc_ViewChanged(sender As Object, e As EventArgs)
        Dim s = GetScale(ViewScale)
    End Sub
    Private Sub doc_CommandWillStart(sender As Object, e As CommandEventArgs)
        ' Specify compares command names case-insensitively against ClearCommands; AnyCommand
        ' clears as soon as any command starts.
        If (ClearWhenMode = ClearWhen.Specify AndAlso ClearCommands.Any(Function(x) x.ToUpper = e.GlobalCommandName.ToUpper)) OrElse
            (ClearWhenMode = ClearWhen.Regen AndAlso e.GlobalCommandName.Any("REGEN")) OrElse
            ClearWhenMode = ClearWhen.AnyCommand Then Clear()
    End Sub


    Public Sub Clear()
        ' Markers are erased and disposed before the handlers are detached.
        ClearMarkers()
        Dim doc = Core.Application.DocumentManager.MdiActiveDocument
        RemoveHandler doc.CommandWillStart, AddressOf doc_CommandWillStart
        RemoveHandler doc.ViewChanged, AddressOf Doc_ViewChanged
    End Sub
    Private Sub ClearMarkers()
        For Each ent In m_mrkers
            If ent IsNot Nothing Then
                GraphicsInterface.TransientManager.CurrentTransientManager.EraseTransient(ent, intColl)
                ent.Dispose()
            End If
        Next
        ' Emptying the list makes HasEntity false and makes a second Clear erase nothing.
        m_mrkers.Clear()
    End Sub

    Public Shared Sub ClearMarkup()
        For Each mrkup In Markups
            mrkup.Clear()
        Next
        Markups = New List(Of MarkupItem)
    End Sub

End Class
End Namespace

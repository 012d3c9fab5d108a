' Adds a command that copies drawing content inside a user-picked rectangle, clips it, scales it
' and lets the user drag it into place. A module wraps the native acedCmd entry point, and
' CommandOld builds the result buffer it needs from mixed managed values. The command first runs
' Kiem_Tra_Ban_Quyen99 on an Active_main form and shows that form instead of continuing when the
' check returns False. The worker moves the clipped set so the rectangle's lower-left corner sits
' at the origin, scales it by a factor stored through Regs, and loops a jig so keywords can change
' the scale before placement. Scale and FitDimScale keep dimension values matching the unscaled
' geometry.
Imports Autodesk.AutoCAD.Runtime
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Geometry
Imports System.Runtime.InteropServices
Imports vallavan.Mat_Bang_Cot
Imports vallavan.ThuVienScale

Module mdl_command_khung

    ''' <summary>
    ''' Binds to acedCmd exported by accore.dll; it takes a pointer to a result-buffer chain and
    ''' runs it as command input.
    ''' </summary>
    <DllImport("accore.dll", CharSet:=CharSet.Unicode, CallingConvention:=CallingConvention.Cdecl, EntryPoint:="acedCmd")>
    Private Function acedCmd(ByVal resbuf As IntPtr) As Integer
    End Function

    Public Sub Command(ByVal args As ResultBuffer)
        acedCmd(args.UnmanagedObject)
    End Sub
    ''' <summary>
    ''' The whole buffer is built before acedCmd is called, so an unsupported argument throws before
    ''' any command input is sent.
    ''' </summary>
    Public Sub CommandOld(ByVal ed As Editor, ByVal ParamArray args() As Object)
        Using buf As New ResultBuffer
        For Each x In args
            ' Matches on the short runtime type name, so only these exact types qualify; a Single
            ' or Int64, for example, reaches Case Else.
            Select Case (x.GetType.Name)
                Case "String" : buf.Add(New TypedValue(5005, x))                         'Control string.
                Case "Int16" : buf.Add(New TypedValue(5003, x))                         'short integer.
                Case "Int32" : buf.Add(New TypedValue(5010, x))
                Case "Double" : buf.Add(New TypedValue(5001, x))                         'real number (or angle)
                Case "Point2d" : buf.Add(New TypedValue(5002, x))                         'two-dimensional point.
                Case "Point3d" : buf.Add(New TypedValue(5009, x))                         'Three-dimensional point.
                Case "ObjectId" : buf.Add(New TypedValue(5006, x))                           'entity name.
                ' Arrays and collections expand into one entry per id, in order.
                Case "ObjectId[]"
                    Dim ids() As ObjectId = x
                    For Each id As ObjectId In ids
                        buf.Add(New TypedValue(5006, id))                         'entity name.
                    Next

                Case "ObjectIdCollection"
                    For Each id As ObjectId In CType(x, ObjectIdCollection)
                        buf.Add(New TypedValue(5006, id))                         'entity name.
                    Next

                Case "SelectionSetDelayMarshalled", "SelectionSetFullyMarshalled" : buf.Add(New TypedValue(5007, x))                         'pick set (selection set)
                Case Else : Throw New InvalidOperationException("Unsupported type in Command() method")
            End Select
        Next
        acedCmd(buf.UnmanagedObject)
        End Using
    End Sub

End Module

Public Class cls_ScaleBanVe
    Sub New()

    End Sub
    <CommandMethod("SGK_VALLAVAN")>
    Public Sub Tao_hinhve_chi_tiet()
        Dim frm As Active_main = New Active_main
        ' On False the form is shown modally and the command ends without drawing anything.
        If frm.Kiem_Tra_Ban_Quyen99() = False Then
            Application.ShowModalDialog(frm)
            Exit Sub
        Else
            Call Tao_hinhve_chi_tiet_SP()
        End If
    End Sub
    Shared Sub Tao_hinhve_chi_tiet_SP()
        Dim ext As Extents3d = ThuVien_Scale.GetRectangle(Curs.Editor)
        ' A pick narrower or shorter than one drawing unit ends the command.
        If ThuVien_Scale.Width(ext) < 1 OrElse ThuVien_Scale.Height(ext) < 1 Then Return
        Dim ed As Editor = Curs.Editor
        ' A crossing window also catches entities only partly inside; the trim step that follows
        ' works against the rectangle polyline.
        Dim obv As PromptSelectionResult = ed.SelectCrossingWindow(ext.MinPoint, ext.MaxPoint)
        If obv.Status <> PromptStatus.OK OrElse obv.Value Is Nothing OrElse obv.Value.Count = 0 Then Return
        Dim Ply As Polyline = Curves.FromExtents(ext)
        Dim dbs As DBObjectCollection = TrimOutSide.TrimOutside(Ply, ThuVien_Scale.Clone(ThuVien_Scale.IDS(obv.Value)))
        Tbls.SetLayer(Ply, mdl_setup_sxcad.LA_TRUC())
        Ply.LinetypeScale = 30
        Ply.ColorIndex = 1
        ThuVien_Scale.SetLinetype(Ply, "ByLayer")
        ThuVien_Scale.ToDatabase(Ply, Nothing, Nothing)
        ' A clone of the frame joins the content set, so it moves and scales with the content.
        dbs.Add(Ply.Clone)
        Dim dsx As Point3d = ext.MinPoint
        ' Shifts by minus MinPoint so the corner lands at the origin; with MinPoint (100,50),
        ' everything moves by (-100,-50), and later scaling about Point3d.Origin keeps that corner
        ' fixed.
        ThuVien_Scale.Move(dbs, -dsx.GetAsVector)

        ' Persisted factor, defaulting to 1.0; values below 0.00001, including zero or negative
        ' ones, are raised to 0.00001.
        Dim Sc As Double = Regs.Get("vallaVan\vallavan", "DT1.Scale", 1.0)
        If Sc < 0.00001 Then Sc = 0.00001
        ' dbs stays unscaled, and each new factor re-clones from it, so choosing 2 and then 3
        ' gives 3, not 6.
        Dim dbss As DBObjectCollection = ThuVien_Scale.Clone(dbs)
        If Not Maths.Eq(Sc, 1, 0.00001) Then Scale(dbss, Sc, Point3d.Origin)
        Dim kw As String = ""
        Dim stt As PromptStatus = ThuVien_Scale.JigTranslationWithBasePoint(dbss, dsx, "Scale", kw, "Xác định điểm đặt")
        ' Repeats while the user answers with a keyword; any other status ends the loop, and only
        ' OK places the result.
        While stt = PromptStatus.Keyword
            If ThuVien_Scale.Any(kw, "scale") Then
                Dim pdo As New PromptDoubleOptions("Xác đinh")
                Dim pdo1 As New PromptDistanceOptions("\nNhập tỷ lệ phóng to")
                pdo1.AllowZero = False
                pdo1.AllowNegative = False
                pdo1.AllowNone = True
                pdo1.DefaultValue = Sc
                Dim k As PromptDoubleResult = ed.GetDistance(pdo1)
                ' Enter (None) keeps the current factor; cancel or any other non-OK status exits
                ' without placing.
                If k.Status <> PromptStatus.OK AndAlso k.Status <> PromptStatus.None Then Exit Sub
                ' Rebuilds only when the new factor, clamped to 0.00001, differs from the current
                ' one by more than the tolerance; the new value is also saved for the next run.
                If k.Status = PromptStatus.OK AndAlso Not Maths.Eq(Sc, Math.Max(k.Value, 0.00001), 0.00001) Then
                    Sc = Math.Max(k.Value, 0.00001)
                    Regs.Set("vallaVan\vallavan", "DT1.Scale", Sc)
                    dbss = ThuVien_Scale.Clone(dbs)
                    If Not Maths.Eq(Sc, 1, 0.00001) Then Scale(dbss, Sc, Point3d.Origin)
                End If
            End If
            stt = ThuVien_Scale.JigTranslationWithBasePoint(dbss, dsx, "Scale", kw, "Xác định điểm đặt")
        End While
        If stt = PromptStatus.OK Then
            ' Adds back the corner offset that was removed before scaling.
            ThuVien_Scale.TransformBy(dbss, Matrix3d.Displacement(dsx.GetAsVector))
            DatabaseExtensions.ToDatabase(dbss)
        End If
    End Sub
    Shared Sub Scale(dbs As DBObjectCollection, sc As Double, pt As Point3d)
        If Maths.Eq(sc, 1, 0.00001) Then Return
        ThuVien_Scale.TransformBy(dbs, Matrix3d.Scaling(sc, pt))
        For Each ent As Entity In dbs
            Dim di As Dimension = TryCast(ent, Dimension)
            If di IsNot Nothing Then Call FitDimScale(di, sc)
        Next
    End Sub
    Shared Sub FitDimScale(di As Dimension, sc As Double)
        ' Only rotated and aligned dimensions are adjusted; other Dimension types keep their
        ' settings.
        If Maths.Eq(sc, 1, 0.00001) OrElse di Is Nothing Then Return
        Dim ro As RotatedDimension = TryCast(di, RotatedDimension)
        If ro IsNot Nothing Then
            ' With sc = 2, a length of 10 becomes 20; Dimlfac 1 becomes 0.5, so 10 is still shown,
            ' while Dimscale 2 enlarges text and arrows along with the geometry.
            ro.Dimscale *= sc
            ro.Dimlfac /= sc
            Return
        End If
        Dim al As AlignedDimension = TryCast(di, AlignedDimension)
        If al IsNot Nothing Then
            al.Dimscale *= sc
            al.Dimlfac /= sc
            Return
        End If
    End Sub


End Class

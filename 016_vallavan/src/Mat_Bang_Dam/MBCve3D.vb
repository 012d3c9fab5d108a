' Builds 3D column solids from plan outlines. GetAll prompts for polylines or circles that carry
' ColumnInfor.XName XData and keeps each one that yields a named ColumnInfor. DrawMBC3d sets the
' height of each column and calls GetSection, which turns the outline into its largest region.
' NewSolid3d then sweeps that region along a vertical line, tags the solid and adds it to the
' drawing. The draw flag decides whether the new solids are committed or rolled back.
Imports System.Runtime.InteropServices
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime
Imports sxCAD_NET10

Namespace Mat_Bang_Dam
Module MBCve3D
    Public Function GetAll() As List(Of ColumnInfor)
        Dim ed = Curs.Editor
        Dim r = ed.GetSelection(New SelectionFilter({New TypedValue(DxfCode.Start, "*POLYLINE,CIRCLE"),
                                                    New TypedValue(-3),
                                                    New TypedValue(1001, ColumnInfor.XName)}))
        ' A cancelled prompt returns an empty list, never Nothing.
        If r.Status <> PromptStatus.OK Then Return New List(Of ColumnInfor)
        Dim db = Autodesk.AutoCAD.DatabaseServices.HostApplicationServices.WorkingDatabase,
            bs As New List(Of List(Of String)),
            cls As New List(Of ColumnInfor)
        Using tr = db.TransactionManager.StartTransaction()
            For Each sid As SelectedObject In r.Value
                Dim pl = TryCast(tr.GetObject(sid.ObjectId, OpenMode.ForRead), Curve)
                Dim cl As New ColumnInfor(pl)
                EDs.Princ("Found r=" & cl.Name & " BxH=" & cl.B & "x" & cl.H, "")
                If cl.Name = "" Then Continue For
                cls.Add(cl)
            Next
            ed.WriteMessage(vbLf & "cvs=" & cls.Count)
            tr.Commit()
        End Using
        Return cls
    End Function


    Public Function DrawMBC3d(allbeams As List(Of ColumnInfor), draw As Boolean) As List(Of Solid3d)
        Dim sds As New List(Of Solid3d)
        Dim doc = Curs.Document
        Dim db As Database = doc.Database
        ' Colour index 11 is used when the window or its colour setting is absent.
        Dim color1 As Integer = If(Tao3DWPF.Instance?.Mau3D_COT?.ColorIndex, 11)
        Dim chieucao As Double

        Using tr = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim mbs As New List(Of Curve)
            Dim dims As New List(Of RotatedDimension)
            chieucao = If(MyCommands.taocotwpf?.tbChieuCaoCot?.Text?.CDouble(0), 3000)
            ' When the text box is missing the height is 3000, and values below 1 also reset to
            ' 3000.
            If chieucao < 1 Then chieucao = 3000

            For Each mb In allbeams
                Dim sext = GetSection(mb)
                If sext Is Nothing Then Continue For
                'Create 3D solid from the cross section
                Dim thick = mb.Height
                ' A column's own Height wins unless it is below 0.1.
                If thick < 0.1 Then
                    thick = chieucao
                End If

                Dim pc = create3D.Centroid(sext)
                ' The path runs straight up from the section centroid; a centroid of (500,500,0)
                ' with thick=3000 ends at (500,500,3000).
                Dim ln = New Line(pc, pc.Move(0, 0, thick))
                Dim sd = NewSolid3d(ln, mb, sext, tr, btr, color1)
                If sd IsNot Nothing Then sds.Add(sd)

            Next
            ' When draw is False, nothing is committed, so the solids added by NewSolid3d are not
            ' kept in the drawing.
            If draw Then
                tr.Commit()
            Else
                tr.Dispose()
            End If
        End Using
        Return sds
    End Function

    Function NewSolid3d(ln As Line, mb As ColumnInfor, rg As Region, tr As Transaction, btr As BlockTableRecord, Optional color As Integer = 2) As Solid3d
        If rg IsNot Nothing Then
            Try
                'Create 3D solid
                rg.TransformBy(Matrix3d.Displacement(create3D.Centroid(rg).GetVectorTo(ln.StartPoint)))
                Dim s = New Solid3d()
                s.CreateSweptSolid(rg, ln, New SweepOptions())
                ' The solid is first moved so that its mass centroid matches the path midpoint.
                s.TransformBy(Matrix3d.Displacement(s.MassProperties.Centroid.GetVectorTo(Curves.MidPoint(ln))))

                If s IsNot Nothing Then
                    Tbls.SetLayer(s, LA_BT)
                    Xdatas.AddXdata(s, "MIVELIA.MBD.ColumnInfor.3DSOLID",
                                    mb.ObjectId, ln.StartPoint, ln.EndPoint)
                    SaveQtoXdata3D.WriteQto_Column(s, mb)
                    s.ColorIndex = color
                    s.ToDatabase(tr, btr)
                    ' The solid's faces are sorted by centroid Z, so the first one is the bottom
                    ' face.
                    Dim ss = Curves.Explode(s).OfType(Of Region).
                        OrderBy(Function(x) create3D.Centroid3d(x).Z).ToList
                    Dim p1 = ss.FirstOrDefault
                    Dim pc = create3D.Centroid3d(p1)
                    ' The bottom face is shifted onto the path start; a face centroid at
                    ' (500,500,-20) against a start of (500,500,0) moves the solid up 20.
                    s.TransformBy(Matrix3d.Displacement(pc.GetVectorTo(ln.StartPoint)))
                End If
                Return s
            Catch
                ' On any failure the region and path are added to the drawing, so they stay
                ' visible, and Nothing is returned.
                rg.ToDatabase(tr, btr, 3)
                ln.ToDatabase(tr, btr, 5)
            End Try
        End If

        Return Nothing
    End Function

    Function GetSection(mb As ColumnInfor) As Region
        Dim cs = Curves.Explode(mb.Curve)
        Try
            Dim r1 = Region.CreateFromCurves(cs)
            If r1 IsNot Nothing AndAlso r1.Count > 0 Then
                ' Nested loops give several regions and only the largest is kept; with areas of
                ' 160000 and 40000, the 160000 one is returned and the rest are disposed.
                Dim r2 = r1.OfType(Of Region).OrderBy(Function(x) -x.Area).FirstOrDefault
                For Each o As DBObject In r1
                    If o IsNot r2 Then o.Dispose()
                Next
                Return r2
            End If
        Finally
            For Each o As DBObject In cs
                ' This runs even when CreateFromCurves throws, and it disposes only pieces that
                ' are not in the database.
                If o.ObjectId.IsNull Then o.Dispose()
            Next
        End Try
        Return Nothing
    End Function

End Module
End Namespace

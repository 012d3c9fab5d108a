' Builds concrete pile-cap data from selected curves. PRCMake3d_mong_coc_thang collects curves
' from the user and runs Draw3dMongCoc under a document lock. Draw3dMongCoc reads every selected
' entity in one transaction and sorts the visible curves into pile-cap records or layer lists,
' returning its list of solids. NewSolid3d sweeps a region along a line into a solid and tags it
' with the owner id and line ends. It adds the solid to the given block table record and drops it
' so its lowest face sits at the line start.
Imports Acalc = Autodesk.AutoCAD.DatabaseServices
Imports COMM = vallaVan.COMMON
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

Imports Acad = Autodesk.AutoCAD
Imports Acap = Autodesk.AutoCAD.ApplicationServices
Imports Adb = Autodesk.AutoCAD.DatabaseServices
Imports Agi = Autodesk.AutoCAD.GraphicsInterface
Imports Ags = Autodesk.AutoCAD.GraphicsSystem
Imports Aed = Autodesk.AutoCAD.EditorInput
Imports Ari = Autodesk.AutoCAD.Runtime
Imports COM = System.Runtime.InteropServices.Marshal

Namespace Mat_Bang_Dam

Module cmd3dMongCoc
    Sub PRCMake3d_mong_coc_thang()
        Dim ed = Curs.Editor
        ' An empty selection exits before the document is locked.
        Dim ids = ed.Select(0, "*line")
        If ids.Count = 0 Then Exit Sub

        ' Database writes from outside a command context need the document lock, which is released
        ' when the Using block ends.
        Using lk = Curs.Document.LockDocument
            Draw3dMongCoc(ids)
        End Using
    End Sub

    ''' <summary>
    ''' Sorts the picked curves: those with MONGCOC_VALLAVAN xdata become pile-cap records, and
    ''' others are kept by layer LA_BT or LA_KHAC, with any other layer ignored.
    ''' </summary>
    Function Draw3dMongCoc(ids As List(Of ObjectId)) As List(Of Solid3d)
        Dim r As New List(Of Solid3d)
        '--------------------------
        Dim doc = Curs.Document
        Dim db = doc.Database
        Dim crv1 As Curve = Nothing
        '--------------------------
        Using tr = db.TransactionManager.StartTransaction
            Dim btr = TryCast(tr.GetObject(db.CurrentSpaceId, Adb.OpenMode.ForWrite), Adb.BlockTableRecord)
            '----------------------------
            Dim color_crv1, color_crv2 As Integer
            color_crv1 = 50
            '----------------------------

            Dim dicMongCoc As New List(Of MongCocInfor)
            Dim dicMocExtent_crvs1 As New List(Of Curve)
            Dim dicMocExtent_crvs2 As New List(Of Curve)

            For Each id As ObjectId In ids
                Dim ent As Entity = TryCast(tr.GetObject(id, Adb.OpenMode.ForRead), Entity)
                ' Entities without extents or that are hidden are skipped.
                If ent Is Nothing OrElse Not ent.Bounds.HasValue OrElse Not ent.Visible Then
                    Continue For
                End If

                crv1 = TryCast(ent, Curve)
                If crv1 IsNot Nothing Then

                    If ent.GetXDataForApplication("MONGCOC_VALLAVAN") IsNot Nothing Then

                        '----- Mong coc hinh thang
                        Dim mcif = MongCocInfor.ReadFrom(crv1)
                        ' Curves whose xdata cannot be read into a record are dropped.
                        If mcif IsNot Nothing Then
                            dicMongCoc.Add(mcif)
                        End If
                    Else
                        ' Object.Equals on strings is an ordinal, case-sensitive match, so a layer
                        ' name differing only in case lands in neither list.
                        If Object.Equals(ent.Layer, LA_BT) Then
                            '-------------Be tong----------------------
                            dicMocExtent_crvs1.Add(crv1)
                        ElseIf Object.Equals(ent.Layer, LA_KHAC) Then
                            dicMocExtent_crvs2.Add(crv1)
                        End If

                    End If


                End If
            Next

            tr.Commit()
        End Using

        '----------------------------------
        Return r
    End Function

    Private Function NewSolid3d(ln As Line, mb As ObjectId, rg As Region, tr As Transaction, btr As BlockTableRecord,
                                Optional color As Integer = 2) As Solid3d
        '-------------------------------
        If rg IsNot Nothing Then
            Try


                '-------------------------------
                rg.TransformBy(Matrix3d.Displacement(rg.Centroid.GetVectorTo(ln.StartPoint)))
                Dim sld3d = New Solid3d
                sld3d.CreateSweptSolid(rg, ln, New SweepOptions())
                ' After sweeping, the solid is recentred on the line's midpoint.
                sld3d.TransformBy(Matrix3d.Displacement(sld3d.MassProperties.Centroid.GetVectorTo(ln.MidPoint)))

                If sld3d IsNot Nothing Then
                    sld3d.SetLayer(LA_BT)
                    Xdatas.AddXdata(sld3d, "MIVELIA.MBD.MongDonInfor.3DSOLID", mb, ln.StartPoint, ln.EndPoint)
                    sld3d.ColorIndex = color
                    sld3d.ToDatabase(tr, btr)

                    '--- Bat dau tim Rg thap nhat ---
                    Dim rgs1 = Curves.Explode(sld3d).OfType(Of Region)()
                    Dim rgs As List(Of Region) = rgs1.OrderBy(Function(x) x.Centroid3d.Z).ToList()
                    Dim rg1 As Region = rgs.FirstOrDefault()
                    Dim pt As Point3d = rg1.Centroid3d
                    For Each x As Region In rgs
                        x.Dispose()
                    Next
                    sld3d.TransformBy(Matrix3d.Displacement(pt.GetVectorTo(ln.StartPoint)))

                End If
                Return sld3d
            Catch ex As Ari.Exception
                EDs.Princ("NewSolid3d: ee=" & ex.ToString, "")
                rg.ToDatabase(tr, btr, 3)
                ln.ToDatabase(tr, btr, 5)
            End Try
        End If
        Return Nothing
    End Function

End Module
End Namespace

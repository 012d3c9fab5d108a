Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry

''' <summary>
''' The plan labels (LT-1, LOV-2...) that the lintel schedule (THONGKELANHTO_SXCAD) writes beside
''' each lintel. A new run first clears the label it left at the same point, then writes it again.
''' </summary>
Module NhanMatBang_LT
    ''' <summary>
    ''' Erases the LT-/LOV- label texts whose insertion point lies within r of (x, y).
    ''' </summary>
    Public Sub XoaNhanCu_LT(x As Double, y As Double, r As Double)
        Dim pt As New Point3d(x, y, 0)
        Using Curs.Document.LockDocument()
            Using tr As Transaction = Curs.Database.TransactionManager.StartTransaction()
                Dim bt As BlockTable = tr.GetObject(Curs.Database.BlockTableId, OpenMode.ForRead)
                Dim ms As BlockTableRecord = tr.GetObject(bt(BlockTableRecord.ModelSpace), OpenMode.ForRead)
                For Each id As ObjectId In ms
                    Dim t = TryCast(tr.GetObject(id, OpenMode.ForRead), DBText)
                    If t Is Nothing OrElse t.Position.DistanceTo(pt) > r Then Continue For
                    If t.TextString.StartsWith("LT-") OrElse t.TextString.StartsWith("LOV-") Then
                        t.UpgradeOpen()
                        t.Erase()
                    End If
                Next
                tr.Commit()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Writes the label at (x, y); goc is the lintel's angle in radians.
    ''' </summary>
    Public Sub AddNhan_LT(x As Double, y As Double, ten As String, CaoChu As Double, goc As Double)
        AddTextSXC(x, y, ten, CaoChu, LA_TEXT, 0.7, goc * 180 / Math.PI, 0, 0)
    End Sub
End Module

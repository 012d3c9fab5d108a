Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn

' The drawing of the vallavan tests: each test starts on a new active document (no blocks, layers
' or entities of an earlier test) with no answers left queued, as the runner starts a command.
Public MustInherit Class DrawingTests

    Protected Sub New()
        Host.TakeQueued()
        Dim docs = Application.DocumentManager
        docs.MdiActiveDocument = docs.Add("")
    End Sub

    Protected Shared Function Db() As Database
        Return Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database
    End Function

    Protected Shared Function Ents(Of T As Entity)() As List(Of T)
        Return Host.SpaceEntities(Db()).OfType(Of T)().ToList()
    End Function

    Protected Friend Shared Function Add(ent As Entity) As ObjectId
        Using tr = Db().TransactionManager.StartTransaction()
            Dim ms = CType(tr.GetObject(Db().CurrentSpaceId, OpenMode.ForWrite), BlockTableRecord)
            Dim id = ms.AppendEntity(ent)
            tr.AddNewlyCreatedDBObject(ent, True)
            tr.Commit()
            Return id
        End Using
    End Function

    Protected Shared Sub Draw(ParamArray lines As String())
        For Each l In lines
            Host.AddDrawingLine(Db(), l)
        Next
    End Sub
End Class

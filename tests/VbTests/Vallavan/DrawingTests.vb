Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports AcStandIn

' The drawing of the vallavan tests: each test starts on a new active document (no blocks, layers
' or entities of an earlier test) with no answers left queued, as the runner starts a command.
Public MustInherit Class DrawingTests

    Protected Sub New()
        Host.TakeQueued()
        While Host.AnswersLeft > 0
            Host.Ask("")
        End While
        NewDrawing()
    End Sub

    ' A new active document, for a second drawing within one test.
    Protected Shared Sub NewDrawing()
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

    ' Defines block Name of the given lines in the drawing, unless it has one: a block of the user's own drawing
    ' (the product's blocks come from its setup template and libraries).
    Protected Shared Sub Def(name As String, ParamArray lines As String())
        If CType(Db().BlockTableId.GetObject(OpenMode.ForRead), BlockTable).Has(name) Then Return
        Draw({"block " & name}.Concat(lines).Concat({"endblock"}).ToArray())
    End Sub

    ' A block reference's attribute values by tag.
    Protected Shared Function Atts(b As BlockReference) As Dictionary(Of String, String)
        Return b.AttributeCollection.Cast(Of ObjectId)().Select(Function(i) CType(i.GetObject(OpenMode.ForRead), AttributeReference)).
            ToDictionary(Function(a) a.Tag, Function(a) a.TextString)
    End Function

    ' What Run writes on the command line (the console).
    Protected Shared Function Output(run As Action) As String
        Dim old = Console.Out, sw As New StringWriter()
        Console.SetOut(sw)
        Try
            run()
        Finally
            Console.SetOut(old)
        End Try
        Return sw.ToString()
    End Function
End Class

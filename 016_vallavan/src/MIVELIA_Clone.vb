Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace MIVELIA_Clone
    ''' <summary>
    ''' Copies of the selected entities, kept out of the drawing, so their geometry can be read and
    ''' worked on without touching the originals. Entities that are not a T are skipped.
    ''' </summary>
    Public Module MIVELIA
        <Extension()>
        Public Function Clone(Of T As Entity)(ids As List(Of ObjectId), Optional tr As Transaction = Nothing) As List(Of T)
            Dim result As New List(Of T)
            If ids Is Nothing OrElse ids.Count = 0 Then Return result
            Dim own As Transaction = If(tr Is Nothing, ids(0).Database.TransactionManager.StartTransaction(), Nothing)
            Try
                For Each id As ObjectId In ids
                    Dim ent As T = TryCast((If(tr, own)).GetObject(id, OpenMode.ForRead), T)
                    If ent IsNot Nothing Then result.Add(CType(ent.Clone(), T))
                Next
            Finally
                If own IsNot Nothing Then own.Dispose()
            End Try
            Return result
        End Function
    End Module
End Namespace

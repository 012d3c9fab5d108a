Imports System.Runtime.CompilerServices
Imports Autodesk.AutoCAD.DatabaseServices

Namespace MIVELIA_Clone
    ''' <summary>
    ''' The rest of MIVELIA (MIVELIA_Clone/MIVELIA.vb): the clone of each id read through the caller's
    ''' transaction. Copies are kept out of the drawing, so their geometry can be worked on without
    ''' touching the originals. Objects that are not a T, or that predicate refuses, are skipped.
    ''' </summary>
    Partial Module MIVELIA
        <Extension()>
        Public Function Clone(Of T As DBObject)(ids As IEnumerable(Of ObjectId), tr As Transaction, predicate As Func(Of T, Boolean)) As List(Of T)
            If tr Is Nothing Then Return Clone(Of T)(ids, predicate)
            Dim result As New List(Of T)
            For Each id As ObjectId In ids
                Dim obj As T = TryCast(tr.GetObject(id, OpenMode.ForRead), T)
                If obj Is Nothing Then Continue For
                Dim copy As T = TryCast(obj.Clone(), T)
                If copy IsNot Nothing AndAlso (predicate Is Nothing OrElse predicate(copy)) Then result.Add(copy)
            Next
            Return result
        End Function
    End Module
End Namespace

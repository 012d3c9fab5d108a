Imports Autodesk.AutoCAD.DatabaseServices

Namespace Shop_Thep_Dam
''' <summary>
''' The clone overloads that GroupObjects.Clone, MienChiuLucExts and cmdAddSteelManual call with ids: copies kept out of the drawing.
''' </summary>
Partial Public Module GroupObjects
    ''' <summary>Clones of the ids that are a T and pass predicate, read through tr.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Clone(Of T As DBObject)(ids As IEnumerable(Of ObjectId), tr As Transaction, predicate As Func(Of T, Boolean)) As List(Of T)
        Dim res As New List(Of T)
        For Each id In ids
            Dim obj = TryCast(TryCast(tr.GetObject(id, OpenMode.ForRead), DBObject)?.Clone(), T)
            If obj IsNot Nothing AndAlso (predicate Is Nothing OrElse predicate(obj)) Then res.Add(obj)
        Next
        Return res
    End Function

    ''' <summary>A clone of the object of id, or Nothing when it is not a T.</summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function Clone(Of T As DBObject)(id As ObjectId) As T
        Return Clone(Of T)({id}).FirstOrDefault()
    End Function
End Module
End Namespace
